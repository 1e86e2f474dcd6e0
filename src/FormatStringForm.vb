' A dialog for editing a composite format string with a live preview. On load the stored
' FormatString is converted by StringHelper into display text for the text box. Each edit converts
' the text back into FormatString and redraws the sample list. Picking a context-menu date pattern
' replaces the text, which runs the same edit path. OK and Cancel only set DialogResult and close,
' so the caller reads FormatString after the dialog returns.
Imports System.Windows.Forms.MenuItem

Public Class FormatStringForm

    Public Sub New(ByVal title As String, ByVal format As String)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The title and format are set after InitializeComponent, so the controls exist, but
        ' before Load fills the text box.
        Me.Text = title
        Me.FormatString = format
    End Sub

    Private _formatString As String
    Public Property FormatString() As String
        Get
            Return _formatString
        End Get
        Set(ByVal value As String)
            _formatString = value
        End Set
    End Property


    Private Sub FormatStringForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        populateCustomContextMenu()
        ' Setting Text here raises TextChanged, so the examples appear on first display without a
        ' separate call.
        FormatStringTextBox.Text = StringHelper.SingleObjectFormatMaskToDisplay(Me.FormatString)
    End Sub

    Private Sub FormatStringTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormatStringTextBox.TextChanged
        Me.FormatString = StringHelper.SingleObjectFormatDisplayToMask(FormatStringTextBox.Text)
        showExamples()
    End Sub

    Private Sub showExamples()
        Dim x As Object
        Me.ExamplesRichTextBox.Clear()
        ' The samples are the current time and a spread of numbers. The literals 1 and 1.0 box as
        ' Integer and Double, so both integer and floating-point formatting are previewed.
        For Each x In New Object() {Now(), 0.9, 0.99, 0.999, 1, 1.0, 9.9, 99.99, 999.999, 9999.9999, 99999.99999}
            Try
                ' If a value throws while being formatted, its line is left out and the rest of
                ' the samples still appear.
                Me.ExamplesRichTextBox.AppendText(x.ToString & " > " & String.Format(Me.FormatString, x) & vbCrLf)
            Catch ex As Exception

            End Try
        Next
    End Sub

    Private Sub FormOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormOKButton.Click
        Me.FormatString = FormatString
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub FormCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormCancelButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub populateCustomContextMenu()
        Try
            Dim x As ContextMenu = New ContextMenu
            For Each thisPrefab As String In New String() {"yyyyMMddHHmmss", "yyyyMMdd", "yyyyMM", "MMdd", "yyyy", "d", "T", "t"}
                ' Each caption shows the pattern and the current time rendered with it, for
                ' example "yyyyMM -> " followed by this year and month. The raw pattern is kept in
                ' Tag for the click handler.
                Dim newItem As MenuItem = New MenuItem(thisPrefab & " -> " & Now().ToString(thisPrefab), AddressOf changeFormatMask)
                newItem.Tag = thisPrefab
                x.MenuItems.Add(newItem)
            Next
            Me.FormatStringTextBox.ContextMenu = x
        Catch ex As Exception

        End Try
    End Sub

    Private Sub changeFormatMask(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' Writing Text raises TextChanged, which updates FormatString and the examples.
            Me.FormatStringTextBox.Text = CType(CType(sender, MenuItem).Tag, System.String)
        Catch ex As Exception

        End Try
    End Sub

End Class
