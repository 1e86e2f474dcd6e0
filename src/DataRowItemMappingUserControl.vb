''' <summary>
''' A WinForms user control that edits one column-to-item mapping against a DataTable. It lists the
''' table's columns in a combo box, shows the mapping's concrete type as a checked radio button, and
''' shows an editable format mask for the custom string case. Populating reads the table passed to
''' the second constructor. Each user edit either replaces the held mapping with a new one of the
''' chosen type or changes it in place, and then RaiseMappingFunctionChanged passes a clone to
''' listeners.
''' </summary>
Public Class DataRowItemMappingUserControl

    Private _dt As DataTable
    Private _cm As DataRowColumnItemMapping = New DataRowColumnItemMapping
    ''' <summary>
    ''' Stays False while populateForm runs, so the change handlers ignore events caused by filling
    ''' the controls; it is set in Finally so the handlers become active even if populating fails.
    ''' </summary>
    Private _loaded As Boolean

    Public Delegate Sub MappingFunctionChangedEventHandler(ByVal sender As DataRowItemMappingUserControl, ByVal map As DataRowColumnItemMapping)
    Public Event MappingFunctionChanged As MappingFunctionChangedEventHandler

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal cm As DataRowColumnItemMapping, ByVal dt As DataTable)
        Me.New()
        _cm = cm
        _dt = dt
    End Sub

    Private Sub DataRowItemMappingUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        populateForm()
    End Sub

    Private Sub populateForm()
        Try
            _loaded = False
            populateColumns()
            populateRadioButtons()
        Catch ex As Exception

        Finally
            _loaded = True
        End Try
    End Sub

    Private Sub populateColumns()
        Try
            Dim i As Integer
            Dim s As String
            ' Stays -1 when no column matches the mapping, which leaves the combo box with no
            ' selection; for columns Id and Name with the mapping on Name it becomes 1.
            Dim compareIndex As Integer = -1

            'List columns
            ComparisonColumnComboBox.Items.Clear()
            For i = 0 To _dt.Columns.Count - 1
                s = _dt.Columns(i).ColumnName
                ComparisonColumnComboBox.Items.Add(s)

                'Track the compared column
                If _cm IsNot Nothing Then
                    If _cm.ColumnName = s Then
                        compareIndex = i
                    End If
                End If
            Next i

            Try
                ' Any failure here is swallowed; SetError afterwards reports whatever LastError
                ' the mapping holds.
                _cm.Configure(_dt)
            Catch ex As Exception

            End Try

            If compareIndex >= 0 Then
                ComparisonColumnComboBox.SelectedIndex = compareIndex
            End If

            SetError()

        Catch ex As Exception

        End Try
    End Sub

    Public Sub SetError()
        Try
            ' Image 0 marks no error and image 2 marks an error; the tooltip shows the error text.
            ColumnLabel.ImageIndex = If(_cm.LastError = "", 0, 2)
            ToolTip1.SetToolTip(ColumnLabel, _cm.LastError)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub populateRadioButtons()
        Try
            ' _cm is typed as DataRowColumnItemMapping, so every mapping passes this first test
            ' and None is checked; a later, more specific test then checks its own button, and all
            ' of this happens while _loaded is False.
            If TypeOf _cm Is DataRowColumnItemMapping Then NoneRadioButton.Checked = True
            If TypeOf _cm Is DataRowToLowerItemMapping Then ToLowerRadioButton.Checked = True
            If TypeOf _cm Is DataRowToUpperItemMapping Then ToUpperRadioButton.Checked = True
            If TypeOf _cm Is DataRowTrimItemMapping Then TrimRadioButton.Checked = True
            If TypeOf _cm Is DataRowToStringItemMapping Then
                CustomRadioButton.Checked = True
                populateFormatMaskTextBox()
                FormatMaskTextBox.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles both checking and unchecking, and acts only on the button that was turned on.
    ''' </summary>
    Private Sub FunctionRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToUpperRadioButton.CheckedChanged, ToLowerRadioButton.CheckedChanged, NoneRadioButton.CheckedChanged, CustomRadioButton.CheckedChanged, TrimRadioButton.CheckedChanged
        Dim customSet As Boolean

        Try
            'Ignore if not loaded
            If Not _loaded Then Exit Sub
            'Ignore if column map is null
            If _cm Is Nothing Then Exit Sub

            'Ignore if unchecking a button - only interested in knowing
            'which one was turned on
            If Not CType(sender, RadioButton).Checked Then Exit Sub

            'Create the appropriate mapping map.
            If NoneRadioButton.Checked Then
                ' Each branch builds a fresh mapping of the chosen type that keeps only the
                ' current column name.
                _cm = New DataRowColumnItemMapping(_cm.ColumnName)

            ElseIf ToUpperRadioButton.Checked Then
                _cm = New DataRowToUpperItemMapping(_cm.ColumnName)

            ElseIf ToLowerRadioButton.Checked Then
                _cm = New DataRowToLowerItemMapping(_cm.ColumnName)

            ElseIf TrimRadioButton.Checked Then
                _cm = new DataRowTrimItemMapping(_cm.columnName)

            ElseIf CustomRadioButton.Checked Then
                ' The mask is read back from the text box, converted from its display form.
                _cm = new DataRowToStringItemMapping(_cm.ColumnName, StringHelper.SingleObjectFormatDisplayToMask(FormatMaskTextBox.Text))
                customSet = True

            End If

            ' The mask box is enabled only while the custom option is chosen.
            If FormatMaskTextBox.Enabled <> customSet Then FormatMaskTextBox.Enabled = customSet

            RaiseMappingFunctionChanged()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub populateFormatMaskTextBox()
        FormatMaskTextBox.Text = StringHelper.SingleObjectFormatMaskToDisplay(CType(_cm, DataRowToStringItemMapping).FormatString)
    End Sub

    Private Sub ComparisonComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComparisonColumnComboBox.SelectedIndexChanged
        Try
            'Ignore if not loaded
            If Not _loaded Then Exit Sub
            'Ignore if nothing selected
            If ComparisonColumnComboBox.SelectedItem Is Nothing Then Exit Sub

            ' Creates a plain mapping when none exists so a column can still be recorded.
            If _cm Is Nothing Then _cm = New DataRowColumnItemMapping

            _cm.ColumnName = CStr(ComparisonColumnComboBox.SelectedItem)

            RaiseMappingFunctionChanged()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormatMaskTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FormatMaskTextBox.TextChanged
        Try
            'Ignore if not loaded
            If Not _loaded Then Exit Sub

            ' When the mapping is not a DataRowToStringItemMapping, the cast throws and the catch
            ' ends the handler without raising the event.
            CType(_cm, DataRowToStringItemMapping).FormatString = StringHelper.SingleObjectFormatDisplayToMask(FormatMaskTextBox.Text)
            RaiseMappingFunctionChanged()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RaiseMappingFunctionChanged()
        Dim cm As DataRowColumnItemMapping

        ' The clone replaces the held mapping, so the control keeps the same instance it hands to
        ' listeners.
        cm = CType(_cm.Clone(), DataRowColumnItemMapping)
        _cm = cm

        RaiseEvent MappingFunctionChanged(Me, cm)
    End Sub

    Private Sub EditCustomMaskButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditCustomMaskButton.Click
        Try
            Dim map As DataRowToStringItemMapping = CType(_cm, DataRowToStringItemMapping)
            Dim f As New FormatStringForm(_cm.ColumnName & " Format Mask", map.FormatString)

            If f.ShowDialog() = DialogResult.OK Then
                'Set the format mask
                FormatMaskTextBox.Text = StringHelper.SingleObjectFormatMaskToDisplay(f.FormatString)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
