' Binds one FileSpec's fields to the form's controls in both directions. populateForm copies the
' values into the checkbox, text boxes and numeric up-downs on Load and on every Refresh, and each
' control's change handler writes its value straight back into _fs. Setting FileSpec replaces the
' object and calls Refresh to redisplay it. The folder button changes only the directory part of
' Filename.
Imports IO = System.IO

Public Class SqlServerFileSpecUserControl

    ''' <summary>
    ''' Starts with a fresh FileSpec so that populateForm has an object to read when the
    ''' parameterless constructor is used.
    ''' </summary>
    Private _fs As New SqlServerDatabaseBuilder.FileSpec

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal fs As SqlServerDatabaseBuilder.FileSpec)
        Me.New()
        _fs = fs
    End Sub

    Public Property FileSpec() As SqlServerDatabaseBuilder.FileSpec
        Get
            Return _fs
        End Get
        Set(ByVal value As SqlServerDatabaseBuilder.FileSpec)
            _fs = value
            Me.Refresh()
        End Set
    End Property

    Private Sub SqlServerFileSpecUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        populateForm()
    End Sub

    Public Overrides Sub Refresh()
        populateForm()
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' Setting each control fires its change handler below, which writes the same value back into
    ''' _fs. A NumericUpDown throws if the value lies outside its Minimum and Maximum.
    ''' </summary>
    Private Sub populateForm()
        PrimaryCheckBox.Checked = _fs.Primary

        NameTextBox.Text = _fs.Name
        FilenameTextBox.Text = _fs.Filename
        SizeNumericUpDown.Value = _fs.SizeMb
        MaxSizeNumericUpDown.Value = _fs.MaxSizeMb
        GrowthNumericUpDown.Value = _fs.FileGrowthMb
    End Sub

    Private Sub PrimaryCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrimaryCheckBox.CheckedChanged
        _fs.Primary = PrimaryCheckBox.Checked
    End Sub

    Private Sub NameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameTextBox.TextChanged
        _fs.Name = NameTextBox.Text
    End Sub

    Private Sub FilenameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilenameTextBox.TextChanged
        _fs.Filename = FilenameTextBox.Text
    End Sub

    Private Sub SizeNumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SizeNumericUpDown.ValueChanged
        ' Convert.ToInt32 rounds a Decimal to the nearest whole number and sends halves to the
        ' even one, so 2.5 becomes 2 and 3.5 becomes 4.
        _fs.SizeMb = Convert.ToInt32(SizeNumericUpDown.Value)
    End Sub

    Private Sub MaxSizeNumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxSizeNumericUpDown.ValueChanged
        _fs.MaxSizeMb = Convert.ToInt32(MaxSizeNumericUpDown.Value)
    End Sub

    Private Sub GrowthNumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrowthNumericUpDown.ValueChanged
        _fs.FileGrowthMb = Convert.ToInt32(GrowthNumericUpDown.Value)
    End Sub

    Private Sub ChangeDirButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeDirButton.Click
        Try
            ' Any exception, for example from an invalid Filename, is swallowed and the dialog is
            ' not shown.
            If _fs.Filename <> "" Then FolderBrowserDialog.SelectedPath = IO.Path.GetDirectoryName(_fs.Filename)
            If FolderBrowserDialog.ShowDialog() = DialogResult.OK Then
                ' Keeps the file name and swaps its folder, so Filename C:\data\db.mdf with folder
                ' D:\new gives D:\new\db.mdf. An empty Filename gives just the folder.
                _fs.Filename = IO.Path.Combine(FolderBrowserDialog.SelectedPath, If(IO.Path.GetFileName(_fs.Filename), String.Empty))
            End If
            Me.Refresh()
        Catch ex As Exception

        End Try
    End Sub
End Class
