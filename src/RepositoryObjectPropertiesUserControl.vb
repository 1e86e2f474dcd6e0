''' <summary>
''' Shows a repository object's search attributes filling the control, with a status bar docked
''' below that summarises the object's encryption and total size. The repository and handle passed
''' to the constructor are only used once the Load event fires, and in design mode Load builds
''' nothing. Any failure during Load is logged and shown in an error box.
''' </summary>
Public Class RepositoryObjectPropertiesUserControl

    Private _rep As Repository
    Private _hand As RepositoryObjectHandle
    Public Sub New(ByVal rep As Repository, ByVal hand As RepositoryObjectHandle)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _rep = rep
        _hand = hand
    End Sub

    Private _bar As StatusBar
    Public Property StatusBar As StatusBar
        Get
            Return _bar
        End Get
        Set(value As StatusBar)
            _bar = value
        End Set
    End Property

    Private Sub RepositoryObjectPropertiesUserControl_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            If DesignMode Then Exit Sub
            Dim usc As New RepositoryObjectSearchAttributesUserControl(_rep, _hand)
            usc.Dock = DockStyle.Fill
            Me.Controls.Add(usc)

            ' The status bar is created here, so populateStatusbar must run after this line or
            ' Me.Statusbar would still be Nothing.
            StatusBar = New StatusBar
            StatusBar.Dock = DockStyle.Bottom
            Me.Controls.Add(StatusBar)

            populateStatusbar()
        Catch ex As Exception
            TraceLog.Log(ex)
            MessageBox.Show(ex.Message, "Repository object properties", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub addAndPositionControl(ByVal c As Control)
        c.Top = 36
        c.Height = Me.Height - c.Top
        c.Width = Me.Width
        Me.Controls.Add(c)
        c.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
    End Sub


    Private Sub populateStatusbar()
        Dim sb As New System.Text.StringBuilder
        ' A failed encryption lookup is ignored, which leaves the buffer empty so no separator is
        ' added below.
        Try
            Dim encrypt As EncryptionSettings = _rep.GetEncryptionSettings(_hand)
            If encrypt.IsEmpty Then
                sb.Append("Not encrypted")
            Else
                sb.Append("Encrypted with ")
                sb.Append(encrypt.PassphraseHandle.Description)
                sb.Append(" using ")
                sb.Append(encrypt.Cypher.ToString)
            End If
        Catch ex As Exception
            'Do nothing
        End Try
        ' Gives e.g. "Not encrypted, 512 Bytes", or just "512 Bytes" when the encryption lookup
        ' failed.
        If sb.Length > 0 Then sb.Append(", ")

        Try
            sb.Append(_rep.GetTotalObjectSize(_hand).ToString)
            sb.Append(" Bytes")
        Catch ex As Exception
            ' A failed size lookup still leaves a placeholder, so the text is never empty.
            sb.Append("? Bytes")
        End Try
        Me.Statusbar.Text = sb.ToString
    End Sub

End Class
