Public Class UserControlHostForm
	Implements IVisualPropertyMemento, IHighlightRowsProvider

	Private _title As String
	Private _uc As UserControl
	Private _setState As FormVisualPropertyMemento

	'Constructor(s)
	Public Sub New()
		InitializeComponent()
	End Sub

	Public Sub New(ByVal title As String, ByVal uc As UserControl)
		Me.New()
		_uc = uc
		_title = title
		Me.Controls.Add(_uc)
	End Sub

	Private Sub UserControlHostForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' A title of Nothing also compares equal to "", so either one falls back to the control's
		' text.
		If _title = "" Then
			Me.Text = _uc.Text
		Else
			Me.Text = _title
		End If

		' Sized before docking, so the form is fitted to the control's own size. Once docked, the
		' control follows the form.
		ResizeToAccomodateUC()

		_uc.Dock = DockStyle.Fill
		' Every later size change of the control reruns the fit.
		AddHandler _uc.SizeChanged, AddressOf ResizeToAccomodateUCHandler
		AddHandler _uc.TextChanged, AddressOf UserControl_TextChanged

		'If the embedded usercontrol supports it
		If TypeOf _uc Is IVisualPropertyMemento Then
			AddHandler CType(_uc, IVisualPropertyMemento).StateChanging, AddressOf BubbleIVisualPropertyMementoStateChanging
		End If

		' Any state set before Load is applied again here, once the control is in place.
		PostLoadSetState(_setState)
	End Sub

	Private Sub ResizeToAccomodateUCHandler(ByVal sender As Object, ByVal e As EventArgs)
		ResizeToAccomodateUC()
	End Sub

	Private Sub ResizeToAccomodateUC()
		Try
			'Make sure the form is sized to accomedate this usercontrol
			FormHelper.ResizeParentForm(Me, _uc)

			' Adds the form's border around the control. Example: control minimum 200x150, control
			' 300x200, form 316x239 gives a form minimum of 216x189.
			If _uc.MinimumSize <> Size.Empty Then
				'Set the host form minimum size to be the difference between
				'the hosted usercontrols minimum size and the hosted usercontrols size
				Me.MinimumSize = _uc.MinimumSize + (Me.Size - _uc.Size)
			End If
		Catch ex As Exception
			' Sizing errors are ignored and the form keeps its current size.
			Return
		End Try
	End Sub

	Private Sub UserControl_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
		'Update this form's text with the new usercontrol's text
		Me.Text = _uc.Text
	End Sub

	Public Property State() As SetMemento Implements IVisualPropertyMemento.State
		'--------------------------------------------------------------------------------------------------
		' Special Note: This is the same interface/ functionality implemeted in FormMDIChildComponent
		' V - IMPORTANT THAT IF THIS GETS MODIFIED, THAT YOU ALSO MODIFY THE FORMMDICHILDCOMPONENT V
		'--------------------------------------------------------------------------------------------------
		Get
			Try
				Dim ret As UserControlHostFormVisualPropertyMemento = Nothing

				'Set this UserControlHostForm visual props
				If TypeOf _uc Is IVisualPropertyMemento Then
					Dim ucvp As SetMemento = CType(_uc, IVisualPropertyMemento).State

					' Nothing is saved unless the control supports mementos and returns one.
					If ucvp IsNot Nothing Then
						'Only construct this ucHostFormProp if the container usercontrol returned something

						ret = New UserControlHostFormVisualPropertyMemento
						ret.Location = Me.Location

						'This works even if the Child is maximied or minimized because it will return the size it was (never changed since maximized)
						ret.Size = ApplicationInfo.MainMDIWindow.LastNormalMDIChildSize(Me)

						'Note: We are assuming there will only be one usercontrol hosted (at least one that we
						'need to save the settings for). If there are more, modify this to store as such
						ret.ControlMementos.Add(ucvp)
					End If
				End If
				Return ret
			Catch ex As Exception
				Return Nothing
			End Try
		End Get
		Set(ByVal Value As SetMemento)
			Try
				' A memento of any other type fails the cast, and _setState keeps its previous
				' value.
				_setState = CType(Value, FormVisualPropertyMemento)
				PostLoadSetState(_setState)
			Catch ex As Exception

			End Try
		End Set
	End Property

	Private Sub PostLoadSetState(ByVal Value As SetMemento)
		If Value IsNot Nothing AndAlso TypeOf Value Is FormVisualPropertyMemento Then
			'Set this UserControlHostForm visual props
			_setState.SetState(Me)

			'If the embedded usercontrol supports it
			If TypeOf _uc Is IVisualPropertyMemento AndAlso _setState.ControlMementos.Count > 0 Then
				' Only the first child memento is restored, matching the single one the getter
				' stores.
				CType(_uc, IVisualPropertyMemento).State = _setState.ControlMementos(0)
			End If
		End If
	End Sub

	Event StateChanging(ByVal sender As Object, ByVal args As IVisualPropertyMementoChangeArgs) Implements IVisualPropertyMemento.StateChanging

	Private Sub BubbleIVisualPropertyMementoStateChanging(ByVal sender As Object, ByVal args As IVisualPropertyMementoChangeArgs)
		' Re-raised with this form as the sender.
		RaiseEvent StateChanging(Me, args)
	End Sub

	ReadOnly Property IHighlightRows() As IHighlightRows Implements IHighlightRowsProvider.IHighlightRows
		Get
			If TypeOf _uc Is IHighlightRows Then
				Return CType(_uc, IHighlightRows)
			Else
				' Nothing when the hosted control does not highlight rows.
				Return Nothing
			End If
		End Get
	End Property

End Class


Public Class FormVisualPropertyMemento
	Inherits ControlVisualPropertyMemento

	Public Sub New()
		MyBase.New()
		' Created here so that ControlMementos is not Nothing unless it is set to Nothing.
		_controlMementos = New SetPropertyMementoCollection
	End Sub

	Private _controlMementos As SetPropertyMementoCollection
	Public Property ControlMementos() As SetPropertyMementoCollection
		Get
			Return _controlMementos
		End Get
		Set(ByVal Value As SetPropertyMementoCollection)
			_controlMementos = Value
		End Set
	End Property


End Class

Public Class UserControlHostFormVisualPropertyMemento
	Inherits FormVisualPropertyMemento
	Public Sub New()
		MyBase.New()
	End Sub

	Public Overrides Property Identifier() As String
		Get
			' Built from the first child memento and fails if there is none. Example: child "Grid"
			' gives "UCHF\Grid".
			Return "UCHF\" & Me.ControlMementos(0).Identifier
		End Get
		Set(ByVal Value As String)
			'-- Since we just build this from what is being set, we don't set it
		End Set
	End Property

End Class
