#Region "Imports"

Imports C1.Win.C1TrueDBGrid
Imports Microsoft.VisualBasic.ApplicationServices

#End Region

Public Class EditorFormFactory
#Region "OpenForms"
    ''' <summary>
    ''' Holds an open editor through a WeakReference, so this list alone does not keep a form alive.
    ''' </summary>
    Protected Class WeakEditorReference
        Public Identifier As String
        Private Reference As WeakReference

        Sub New(ByVal id As String, ByVal form As Form)
            Me.Identifier = id
            Me.Form = form
        End Sub
        Public Property Form() As Form
            Get
                ' Returns Nothing once the form has been collected. Callers compare the result
                ' with Is.
                Return CType(Reference.Target, Form)
            End Get
            Set(ByVal Value As Form)
                Reference = New WeakReference(Value)
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Shared by every caller. Each reader or writer of the list locks on its ICollection.SyncRoot.
    ''' </summary>
    Protected Shared OpenForms As New List(Of WeakEditorReference)

    Public Shared Function OpenDefaultEditor(ByVal rep As Repository, ByVal hand As RepositoryObjectHandle) As Form
        Return OpenDefaultEditor(rep.GetObject(hand))
    End Function

    Public Shared Function OpenDefaultEditor(ByVal ro As RepositoryObject) As Form
        Dim frm As Form
        ' The lock covers both the lookup and the creation, so two calls for the same identifier
        ' cannot both create an editor. The nested lock in OpenFormsFindCurrentEditor is on the
        ' same object, and Monitor locks can be re-entered by the same thread.
        SyncLock CType(OpenForms, ICollection).SyncRoot
            frm = OpenFormsFindCurrentEditor(ro)
            If frm Is Nothing Then
                frm = CreateDefaultEditorForm(ro)
                If frm Is Nothing Then
                    ' CreateDefaultEditorForm returns Nothing when no specific form matches and
                    ' CreateDefaultEditorControl also returns Nothing.
                    Throw New ArgumentException("Unable to open editor for " & ro.Identifier)
                End If
                frm.MdiParent = ApplicationInfo.MainMDIWindow()
                frm.Show()

            Else
                FormHelper.BringToFrontAndMakeTheDamnThingVisible(frm)
            End If
            Return frm
        End SyncLock
    End Function


    Public Shared Sub OpenDataSourceBrowser(ByVal ds As DataSource)
        OpenDataSourceBrowser(ds, Nothing)
    End Sub

    Public Shared Sub OpenDataSourceBrowser(ByVal ds As DataSource, ByVal amd As AnsiMetaDataObject)
        Try
            Dim CanProceed As Boolean
            ' Repeats VerifyConnection until it succeeds. A cancelled passphrase, or any answer
            ' other than Yes, leaves without opening the browser.
            While Not CanProceed
                Try
                    ds.AccessFactory.VerifyConnection()
                    CanProceed = True
                Catch ex As PasswordChallengeCancelledException
                    Exit Sub
                Catch ex As Exception
                    Select Case MessageBoxes.DataSourceConnectionFailedRetryYesNo(ds, ex)
                        ' An empty Yes case falls through to another connection attempt.
                        Case MsgBoxResult.Yes
                        Case Else
                            Exit Sub
                    End Select
                End Try
            End While
            Dim frm As New DataSourceObjectBrowserForm(ds, amd)
            frm.MdiParent = ApplicationInfo.MainMDIWindow()
            frm.Show()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Public Shared Function CreateDefaultEditorForm(ByVal title As String, ByVal dt As DataTable) As Form
        Dim host As New UserControlHostForm(title, New SimpleDataSetUserControl(dt))
        Return host
    End Function
    Public Shared Function CreateDefaultEditorControl(ByVal dt As DataTable) As Control
        Return New SimpleDataSetUserControl(dt)
    End Function

    Public Shared Function CreateDefaultEditorForm(ByVal title As String, ByVal dv As DataView) As Form
        Dim host As New UserControlHostForm(title, New SimpleDataSetUserControl(dv))
        Return host
    End Function

    Public Shared Function CreateDefaultEditorForm(ByVal title As String, ByVal hand As RepositoryObjectHandle, ByVal dv As DataView) As Form
        Dim host As New UserControlHostForm(title, New SimpleDataSetUserControl(hand, dv))
        Return host
    End Function

    ''' <summary>
    ''' These are separate Ifs, not ElseIf. If an object matched several types, the last matching
    ''' block decides the form.
    ''' </summary>
    Private Shared Function CreateDefaultEditorForm(ByVal ro As RepositoryObject) As Form
        Dim f As Form = Nothing
        If TypeOf ro Is DataSource Then
            f = New DataSourceConfigurationForm(CType(ro, DataSource), ro.Repository)
        End If

        If TypeOf ro Is AnonimousDataset Then
            Dim ad As AnonimousDataset
            Dim us As UserControl
            ad = CType(ro, AnonimousDataset)
            us = New AnonimousDatasetEditorUserControl(ad)
            f = New UserControlHostOKCancelForm(ad.Description, us, True, True)
        End If
        If TypeOf ro Is DatasetComparison Then
            Dim dsc As DatasetComparison
            dsc = CType(ro, DatasetComparison)
            f = New DatasetComparisonForm(Repository.DefaultRepository, dsc)
        End If

        If TypeOf ro Is DatasetChartRepositoryObject Then
            Dim chart As DatasetChartRepositoryObject
            chart = CType(ro, DatasetChartRepositoryObject)
            f = New DatasetChartForm(Repository.DefaultRepository, chart)
        End If

        If TypeOf ro Is RepositoryPassphraseChallenge Then
            f = RepositoryObjectPasswordSearchForm.ShowSourceObjects(New RepositoryObjectHandle(ro), Repository.DefaultRepository, ApplicationInfo.MainMDIWindow)
        End If

        If TypeOf ro Is RuleTreeDiscoveryModelRepositoryObject Then
            Dim dmro As RuleTreeDiscoveryModelRepositoryObject
            dmro = CType(ro, RuleTreeDiscoveryModelRepositoryObject)

            f = New RuleTreeExplorerSplineForm(ro.Repository, dmro)
        End If

        ' The generic host is used only when no specific form matched above.
        If f Is Nothing Then
            Dim editorControl As UserControl
            editorControl = CreateDefaultEditorControl(ro)
            If Not editorControl Is Nothing Then
                f = New UserControlHostForm(ro.Description, editorControl)
            End If
        End If

        ' A Nothing form is ignored by ManageEditorForm.
        ManageEditorForm(ro.Identifier, f)
        Return f
    End Function

    ''' <summary>
    ''' According to the context id provided, the form will be added to the list of open forms, and the state settings will be managed.
    ''' </summary>
    Public Shared Sub ManageEditorForm(ByVal context As String, ByVal f As Form)
        ' Nothing registered and no handlers attached for a missing form.
        If f Is Nothing Then Exit Sub
        OpenFormsAdd(context, f)

        ' Layout is restored on Load and saved on Closing and before every context change.
        AddHandler f.Load, AddressOf IVisualPropertyMementoStateSetOnLoad
        AddHandler f.Closing, AddressOf EditorClosingHandler
        Dim ivpm As IVisualPropertyMemento = TryCast(f, IVisualPropertyMemento)
        If Not ivpm Is Nothing Then
            AddHandler ivpm.StateChanging, AddressOf IVisualPropertyMementoStateChanging
        End If
    End Sub

    ''' <summary>
    ''' Looks up a saved memento by the identifier of the form's current state. If none is saved,
    ''' the form keeps its own state. Any exception is swallowed and loading continues.
    ''' </summary>
    Private Shared Sub IVisualPropertyMementoStateSetOnLoad(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If TypeOf sender Is IVisualPropertyMemento Then
                Dim ivpm As IVisualPropertyMemento = CType(sender, IVisualPropertyMemento)
                Dim mm As SetMemento = ivpm.State
                If Not mm Is Nothing Then
                    Dim id As String
                    id = mm.Identifier
                    Dim mem As SetMemento = UserVisualProperties.DefaultProperties.VisualProperties.GetMemento(id)
                    If Not mem Is Nothing Then
                        ivpm.State = mem
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub



    ''' <summary>
    ''' The checks run in order, and IRepositoryObjectResult is tested last. Returns Nothing when no
    ''' type matches.
    ''' </summary>
    Public Shared Function CreateDefaultEditorControl(ByVal ro As RepositoryObject) As UserControl

        If TypeOf ro Is DataSourceRuleTreeCommand Then
            Return New DataSourceRuleCommandUserControl(CType(ro, DataSourceRuleTreeCommand))
        End If
        If TypeOf ro Is DataSourceAggregate Then
            Dim dsa As DataSourceAggregate
            dsa = CType(ro, DataSourceAggregate)
            Return New LOVUserControl(Repository.DefaultRepository, dsa)
        End If
        If TypeOf ro Is DataSourceTextCommand Then
            Dim dt As DataSourceTextCommand
            dt = CType(ro, DataSourceTextCommand)
            Return New SqlCommandControl(dt)
        End If

        If TypeOf ro Is RepositoryFolder Then
            Dim rf As RepositoryFolder
            rf = CType(ro, RepositoryFolder)
            Return New RepositoryFolderControl(rf, True, True, True, True)
        End If

        If TypeOf ro Is AnonimousDataset Then
            Dim ad As AnonimousDataset = CType(ro, AnonimousDataset)
            Return New AnonimousDatasetEditorUserControl(ad)
        End If

        If TypeOf ro Is DatasetComparisonResultSetRepositoryObject Then
            Dim dmrro As DatasetComparisonResultSetRepositoryObject
            dmrro = CType(ro, DatasetComparisonResultSetRepositoryObject)

            Return New ComparisonResultUserControl(dmrro)
        End If

        If TypeOf ro Is IRepositoryObjectResult Then
            Return New SimpleDataSetUserControl(CType(ro, IRepositoryObjectResult).Result)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Saves the current layout first, then re-keys the open-form entry from the old handle to the
    ''' new one.
    ''' </summary>
    Private Shared Sub IVisualPropertyMementoStateChanging(ByVal sender As Object, ByVal args As IVisualPropertyMementoChangeArgs)
        PersistVisualMemento(sender)
        OpenFormsChangeEditorContext(sender, args.OldObjectHandle, args.NewObjectHandle)
    End Sub

    Private Shared Sub PersistVisualMemento(ByVal sender As Object)
        If TypeOf sender Is IVisualPropertyMemento Then
            Dim ivpm As IVisualPropertyMemento = CType(sender, IVisualPropertyMemento)
            Dim mm As SetMemento = ivpm.State
            If Not mm Is Nothing Then
                Dim id As String
                id = mm.Identifier
                UserVisualProperties.DefaultProperties.VisualProperties.UpdateSet(mm)
            End If
        End If
    End Sub

    Public Shared Function OpenFormsFindAndShowCurrentEditor(ByVal rep As Repository, ByVal hand As RepositoryObjectHandle) As Form
        Dim frm As Form
        Dim ro As RepositoryObject
        ro = rep.GetObject(hand)
        frm = OpenFormsFindCurrentEditor(ro)
        If Not frm Is Nothing Then
            FormHelper.BringToFrontAndMakeTheDamnThingVisible(frm)
        End If
        Return frm
    End Function

    Public Shared Function OpenFormsFindCurrentEditor(ByVal ro As RepositoryObject) As Form
        SyncLock CType(OpenForms, ICollection).SyncRoot
            ' Returns the first entry with a matching identifier, even if its form has already
            ' been collected.
            For Each wer As WeakEditorReference In OpenForms
                If ro.Identifier = wer.Identifier Then
                    Return wer.Form
                End If
            Next
            Return Nothing
        End SyncLock

    End Function

    Private Shared Sub OpenFormsFormClosing(ByVal sender As Object)
        Dim mi As Integer
        SyncLock CType(OpenForms, ICollection).SyncRoot
            ' Walks backwards so RemoveAt does not shift unvisited items. Every entry for this
            ' form is removed.
            For mi = OpenForms.Count - 1 To 0 Step -1
                Dim wer As WeakEditorReference
                wer = OpenForms.Item(mi)
                If wer.Form Is sender Then
                    OpenForms.RemoveAt(mi)
                End If
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Drops the registration before saving the layout.
    ''' </summary>
    Private Shared Sub EditorClosingHandler(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        OpenFormsFormClosing(sender)
        PersistVisualMemento(sender)

    End Sub

    Private Shared Sub OpenFormsChangeEditorContext(ByVal sender As Object, ByVal oldContext As String, ByVal newContext As String)
        Dim mi As Integer
        SyncLock CType(OpenForms, ICollection).SyncRoot
            ' Only the first entry matching both the old identifier and this form is replaced.
            ' Exit Sub inside SyncLock still releases the lock.
            For mi = 0 To OpenForms.Count - 1
                Dim wer As WeakEditorReference
                wer = OpenForms.Item(mi)
                If oldContext = wer.Identifier AndAlso wer.Form Is sender Then
                    OpenForms.Item(mi) = New WeakEditorReference(newContext, wer.Form)
                    Exit Sub
                End If
            Next
            ' Reached only when no matching entry exists. The form is then registered under the
            ' new context.
            OpenFormsAdd(newContext, CType(sender, Form))
        End SyncLock

    End Sub

    ''' <summary>
    ''' No duplicate check, so the same form can appear more than once.
    ''' </summary>
    Private Shared Sub OpenFormsAdd(ByVal context As String, ByVal f As Form)
        OpenForms.Add(New WeakEditorReference(context, f))
    End Sub


#End Region

End Class
