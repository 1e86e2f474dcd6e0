''' <summary>
''' A three-choice prompt: each button stores which one was pressed in a response field and closes
''' the form, so callers read response once the form has closed.
''' </summary>
Public Class TriStateMessageBox

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	Enum TriStateMsgResponse
		DefaultButton
		OptionButton
		CancelButton
	End Enum

	''' <summary>
	''' Starts as DefaultButton, the enum's zero value, so a form closed without any button reads as
	''' DefaultButton.
	''' </summary>
	Private _response As TriStateMsgResponse
	ReadOnly Property response() As TriStateMsgResponse
		Get
			Return _response
		End Get
	End Property

	Private Sub DefaultButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefaultButton.Click
		_response = TriStateMsgResponse.DefaultButton
		Me.Close()
	End Sub

	Private Sub OptionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionButton.Click
		_response = TriStateMsgResponse.OptionButton
		Me.Close()
	End Sub

	Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormCancelButton.Click
		_response = TriStateMsgResponse.CancelButton
		Me.Close()
	End Sub

End Class
