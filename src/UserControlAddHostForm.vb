''' <summary>
''' Hosts a supplied user control under a title and description, and passes clicks on its add button
''' to listeners through NewButtonClick, with the form as sender. The constructors only store
''' values, and Load later places the control, docked to fill, and sets the texts and tooltip.
''' </summary>
Public Class UserControlAddHostForm
	Private _uc As UserControl
	Private _title, _desc As String
	''' <summary>
	''' Kept unless the four-argument constructor replaces it.
	''' </summary>
	Private _tooltip As String = "Add"

	Event NewButtonClick(ByVal sender As Object)

	Public Sub New(ByVal title As String, ByVal desc As String, ByVal uc As UserControl)
		InitializeComponent()
		_title = title
		_desc = desc
		_uc = uc
	End Sub

	Public Sub New(ByVal title As String, ByVal desc As String, ByVal tooltip As String, ByVal uc As UserControl)
		Me.New(title, desc, uc)
		_tooltip = tooltip
	End Sub

	Public Property UserControl() As UserControl
		Get
			Return Me._uc
		End Get
		Set(ByVal Value As UserControl)
			' Clears every control in the panel before adding the new one. The new control is
			' docked to fill the panel.
			UCPanel.Controls.Clear()
			_uc = Value
			UCPanel.Controls.Add(_uc)
			If _uc IsNot Nothing Then _uc.Dock = DockStyle.Fill
		End Set
	End Property

	Private Sub UserControlAddHostForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Exceptions are swallowed, so a failing step silently skips every step after it, the
		' tooltip included.
		Try
			Me.Text = _title
			DescLabel.Text = _desc
			UCPanel.Controls.Add(_uc)
			_uc.Dock = DockStyle.Fill
			ToolTip1.SetToolTip(AddButton, _tooltip)
		Catch ex As Exception

		End Try
	End Sub

	Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
		RaiseEvent NewButtonClick(Me)
	End Sub
End Class
