''' <summary>
''' Shows an anonymous dataset (for instance the rows a merge just produced) and lets the user name
''' it. Hosted in a UserControlHostOKCancelForm: OK saves it under the name, Cancel drops the
''' changes, and closing the window any other way asks whether to save them.
''' </summary>
Public Class AnonimousDatasetEditorUserControl

    Private _ad As AnonimousDataset
    Private _results As SimpleDataSetUserControl
    ''' <summary>
    ''' Set once OK or Cancel has decided what happens to the changes, so closing does not ask again.
    ''' </summary>
    Private _closeDecided As Boolean
    Private _host As Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal ad As AnonimousDataset)
        Me.New()
        _ad = ad
        DescriptionTextBox.Text = ad.Description
        Me.Text = ad.Description

        ' The grid highlights rows under the dataset's identifier, so a chart over it can point
        ' out rows here.
        _results = New SimpleDataSetUserControl(New RepositoryObjectHandle(ad), New DataView(ad.Result))
        _results.Dock = DockStyle.Fill
        ResultPanel.Controls.Add(_results)
    End Sub

    Private Sub AnonimousDatasetEditorUserControl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If DesignMode OrElse _ad Is Nothing Then Exit Sub
        Try
            _host = ParentForm
            If TypeOf _host Is IUserControlHostOKCancel Then
                Dim okc As IUserControlHostOKCancel = CType(_host, IUserControlHostOKCancel)
                AddHandler okc.HostOKButtonClickClose, AddressOf HostOKButtonClickClose
                AddHandler okc.HostCancelButtonClickClose, AddressOf HostCancelButtonClickClose
            End If
            If TypeOf _host Is IUserControlHostClosing Then
                AddHandler CType(_host, IUserControlHostClosing).HostClosing, AddressOf HostClosing
            ElseIf _host IsNot Nothing Then
                AddHandler _host.Closing, AddressOf HostClosing
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A dataset that was never saved always counts as changed.
    ''' </summary>
    Private ReadOnly Property HasChanges() As Boolean
        Get
            If _ad Is Nothing Then Return False
            Return _ad.ObjectState = PersistanceStatus.Added OrElse DescriptionTextBox.Text.Trim <> _ad.Description
        End Get
    End Property

    Private Sub DescriptionTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DescriptionTextBox.TextChanged
        ' The host window's title follows the name.
        Me.Text = DescriptionTextBox.Text
    End Sub

    ''' <summary>
    ''' A new dataset is persisted whole; one already stored only gets its new name. Returns False,
    ''' after telling the user, when there is no name or the repository refused the save.
    ''' </summary>
    Private Function Save() As Boolean
        Dim name As String = DescriptionTextBox.Text.Trim
        If name = "" Then
            MsgBox("Please give the dataset a name.", MsgBoxStyle.Exclamation, "Save dataset")
            DescriptionTextBox.Focus()
            Return False
        End If
        Try
            If _ad.ObjectState = PersistanceStatus.Added Then
                _ad.Description = name
                _ad.Persist()
            ElseIf name <> _ad.Description Then
                _ad.Repository.RenameRepositoryObject(_ad.Identifier, name)
                _ad.Description = name
            End If
            Return True
        Catch ex As PasswordChallengeCancelledException
            MessageBoxes.PassphraseCanceled()
            Return False
        Catch ex As Exception
            TraceLog.Log(ex)
            MsgBox("Unable to save " & name & ":" & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, "Save dataset")
            Return False
        End Try
    End Function

    Private Sub HostOKButtonClickClose(ByVal sender As Object, ByVal args As System.ComponentModel.CancelEventArgs)
        If Save() Then
            _closeDecided = True
        Else
            args.Cancel = True
        End If
    End Sub

    Private Sub HostCancelButtonClickClose(ByVal sender As Object, ByVal args As System.ComponentModel.CancelEventArgs)
        _closeDecided = True
    End Sub

    ''' <summary>
    ''' Closing by the window's close box, or with the main window: Yes saves (and stays open if
    ''' that fails), No drops the changes, Cancel keeps the window.
    ''' </summary>
    Private Sub HostClosing(ByVal sender As Object, ByVal args As System.ComponentModel.CancelEventArgs)
        Try
            If _closeDecided OrElse args.Cancel OrElse Not HasChanges Then Exit Sub
            Select Case MessageBoxes.SaveChangesYNC(DescriptionTextBox.Text)
                Case MsgBoxResult.Yes
                    If Save() Then
                        _closeDecided = True
                    Else
                        args.Cancel = True
                    End If
                Case MsgBoxResult.No
                    _closeDecided = True
                Case Else
                    args.Cancel = True
            End Select
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

End Class
