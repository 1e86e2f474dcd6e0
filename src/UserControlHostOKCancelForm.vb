''' <summary>
''' Shows a supplied user control in a dialog with OK and Cancel buttons, and lets listeners veto
''' either button through cancelable events before the form sets its DialogResult and closes. The
''' constructors store the title, the control and the initial button states. Load adds the control
''' to the host panel, sizes the form around it, docks it, and applies the title and button states.
''' Closing is announced through HostClosing, and a veto there also resets the result to Cancel.
''' </summary>
Public Class UserControlHostOKCancelForm
	Implements IUserControlHostClosing, IUserControlHostOKCancel

	''' <summary>
	''' OK defaults to False and Cancel to True, so the two-argument constructor leaves OK disabled
	''' and Cancel enabled after Load.
	''' </summary>
	Private _initFormOKButtonEnabled As Boolean
	Private _initFormCancelButtonEnabled As Boolean = True
	Private _title As String
	Private _uc As UserControl

	'Constructor(s)
	Public Sub New()
		InitializeComponent()
	End Sub

	Public Sub New(ByVal title As String, ByVal uc As UserControl, ByVal enableOK As Boolean, ByVal enableCancel As Boolean)
		Me.New(title, uc)
		_initFormOKButtonEnabled = enableOK
		_initFormCancelButtonEnabled = enableCancel
	End Sub

	Public Sub New(ByVal title As String, ByVal uc As UserControl)
		Me.New()
		_uc = uc
		_title = title
	End Sub

	Private Sub UserControlHostOKCancelForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Me.HostPanel.Controls.Add(_uc)

		' Sizing happens before docking, so the helper sees the control's own size, not one
		' already stretched to fill the panel.
		FormHelper.ResizeParentForm(Me, Me.HostPanel, _uc)

		_uc.Dock = DockStyle.Fill

		' An empty or Nothing title falls back to the control's text, which
		' UserControl_TextChanged then keeps in sync.
		If _title <> "" Then
			Me.Text = _title
		Else
			Me.Text = _uc.Text
		End If

		AddHandler _uc.TextChanged, AddressOf UserControl_TextChanged

		FormOKButton.Enabled = _initFormOKButtonEnabled
		FormCancelButton.Enabled = _initFormCancelButtonEnabled
	End Sub

	Private Sub FormOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormOKButton.Click
		Dim args As New System.ComponentModel.CancelEventArgs

		RaiseEvent HostOKButtonClickClose(Me, args)

		' Any handler that sets Cancel keeps the form open. With no handlers, the form closes with
		' OK.
		If Not args.Cancel Then
			Me.DialogResult = DialogResult.OK
			Me.Close()
		End If
	End Sub

	Private Sub FormCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormCancelButton.Click
		Dim args As New System.ComponentModel.CancelEventArgs

		RaiseEvent HostCancelButtonClickClose(Me, args)

		If Not args.Cancel Then
			Me.DialogResult = DialogResult.Cancel
			Me.Close()
		End If
	End Sub

	Private Sub UserControlHostOKCancelForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		RaiseEvent HostClosing(Me, e)

		' A vetoed close leaves DialogResult as Cancel rather than an OK set just before by the OK
		' button.
		If e.Cancel Then
			Me.DialogResult = DialogResult.Cancel
		End If
	End Sub


	Event HostClosing(ByVal sender As Object, ByVal args As System.ComponentModel.CancelEventArgs) Implements IUserControlHostClosing.HostClosing
	Event HostCancelButtonClickClose(ByVal sender As System.Object, ByVal args As System.ComponentModel.CancelEventArgs) Implements IUserControlHostOKCancel.HostCancelButtonClickClose
	Event HostOKButtonClickClose(ByVal sender As System.Object, ByVal args As System.ComponentModel.CancelEventArgs) Implements IUserControlHostOKCancel.HostOKButtonClickClose

	Private Sub UserControl_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
		'-- Change this form's text to reflect the embedded usercontrols text
		Me.Text = _uc.Text
	End Sub

End Class
