Imports System.Threading

Public Class ComparisonWizardForm

#Region "Members"

	Private _rep As Repository
	Private _objs As RepositoryObjectHandleCollection

	Private _comps As New List(Of DatasetComparison)

#End Region

#Region "Public Constructors"

	Public Sub New()
		InitializeComponent()
	End Sub

	Public Sub New(ByVal rep As Repository, ByVal objs As RepositoryObjectHandleCollection)
		Me.New()
		_rep = rep
		_objs = objs
	End Sub

#End Region

#Region "Handlers"

	Private Sub ComparisonWizardForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
		' Keeps the form from growing beyond its size at load.
		Me.MaximumSize = Me.Size
		populateForm()
	End Sub

#End Region

#Region "Methods"

	Private Sub populateForm()
		Try    'this entire block in try-catch since otherwise a failure may prevent the form from opening, which could be very awkward.

			'enable the option to run a difference between two existing objects if and only if exactly 2 objects are selected
			Me.DiffTwoExistingPanel.Enabled = _objs.Count = 2

		Catch ex As Exception

		End Try
	End Sub

	Private Sub ReExecuteCmdLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ReExecuteCmdLinkLabel.LinkClicked
		Try

			Dim di As New FormHelper
			' Stops a second click from starting another run while the thread works.
			di.DisableEnabledControls(Me)

			Dim t As New Thread(AddressOf ReExecuteSource)
			t.Start()
		Catch ex As Exception
			TraceLog.Log(ex)

			Try
				Me.Close()
			Catch
			End Try
		End Try
	End Sub

	Private Sub DiffTwoExisting_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles DiffTwoExistingLinkLabel.LinkClicked
		Try
			' Item 0 is the left (old) side and item 1 the right; this link is enabled only when
			' exactly two objects are selected.
			Dim dOld As RepositoryObject = _objs.Item(0).GetObject(_rep)
			Dim dNew As RepositoryObject = _objs.Item(1).GetObject(_rep)
			Dim dc As DatasetComparison = createComp(dOld, dNew)
			EditorFormFactory.OpenDefaultEditor(dc) 'display the difference
		Catch ex As Exception
            TraceLog.Log(ex)
        Finally
            Me.Close()
        End Try
    End Sub


    Private Sub ReExecuteSource()
        Try
            For Each roh As RepositoryObjectHandle In _objs
				Dim oldObj As RepositoryObject = roh.GetObject(_rep)
                ' Only objects that are both executable and results can be re-run and compared;
                ' others are skipped, and if none qualify the form just closes.
                If TypeOf oldObj Is IRepositoryObjectExecutable AndAlso TypeOf oldObj Is IRepositoryObjectResult Then
                    Dim newObj As IRepositoryObjectExecutable = oldObj
                    Dim de As RepositoryObject = newObj.CloneAndExecute(New RepositoryObjectExecutionContext)
                    Dim dc As DatasetComparison = createComp(oldObj, de)

                    ' Read only by WakeUp, which runs after this loop has finished.
                    _comps.Add(dc) 'to be displayed on the main thread
                End If
            Next
        Catch ex As Exception
            TraceLog.Log(ex)
        Finally
            ' Runs in Finally so the form always closes, even when a command fails; comparisons
            ' built before the failure are still shown. Invoke blocks this thread until WakeUp
            ' returns.
            FormHelper.InvokeUnlessClosed(Me, New ThreadStart(AddressOf WakeUp)) 'the rest must be done on the main thread
        End Try
    End Sub

    Private Sub WakeUp()
        Try
            For Each dc In _comps
                Try
                    EditorFormFactory.OpenDefaultEditor(dc) 'display the difference
                Catch ex As Exception
                    TraceLog.Log(ex)
                End Try
            Next
        Finally
            Me.Close()
        End Try
    End Sub

    Private Function createComp(ByVal left As RepositoryObject, ByVal right As RepositoryObject) As DatasetComparison
        Dim dc As New DatasetComparison(_rep)
        DatasetDiffFactory.CreateMappings(dc, left, right)

        'set the comparison's initial source values
        dc.SourceLeft = New RepositoryObjectHandle(left)
        dc.SourceRight = New RepositoryObjectHandle(right)

        Return dc
    End Function

#End Region

End Class
