''' <summary>
''' Opens the windows an object's History and Properties menus ask for. One window per object and
''' kind: asking again brings the open one to the front.
''' </summary>
Public Class MainFormFactoryClass

    ''' <summary>
    ''' Open history and properties windows, by "KIN\kin id" and "PROPERTIES\id".
    ''' </summary>
    Private Shared _openForms As New Dictionary(Of String, Form)

    ''' <summary>
    ''' Lists the object's versions: every object of its type that shares its KinIdentifier (each
    ''' execution or clone of a command, for instance), newest first. Does nothing for an object
    ''' that has not been saved (hand is Nothing).
    ''' </summary>
    Public Shared Sub ShowKinForm(ByVal rep As Repository, ByVal hand As RepositoryObjectHandle)
        If rep Is Nothing OrElse hand Is Nothing Then Exit Sub

        Dim ro As RepositoryObject = rep.GetObject(hand)
        Dim key As String = "KIN\" & ro.KinIdentifier
        If bringToFront(key) Then Exit Sub

        Dim gen As New KinFolderGenerator(rep, ro)
        Dim rfc As New RepositoryFolderControl(gen, False, True, False, False)
        Dim f As New UserControlHostForm("History of " & ro.Description, rfc)
        showForm(key, f)
    End Sub

    ''' <summary>
    ''' The object's search attributes, with its encryption and stored size in the status bar.
    ''' </summary>
    Public Shared Sub ShowKinFormPropertiesForm(ByVal rep As Repository, ByVal hand As RepositoryObjectHandle)
        If rep Is Nothing OrElse hand Is Nothing Then Exit Sub

        Dim key As String = "PROPERTIES\" & hand.Identifier
        If bringToFront(key) Then Exit Sub

        Dim title As String = "Properties"
        If hand.Description <> "" Then title = hand.Description & " Properties"
        Dim f As New UserControlHostForm(title, New RepositoryObjectPropertiesUserControl(rep, hand))
        showForm(key, f)
    End Sub

    Private Shared Function bringToFront(ByVal key As String) As Boolean
        Dim f As Form = Nothing
        If _openForms.TryGetValue(key, f) AndAlso Not f.IsDisposed Then
            FormHelper.BringToFrontAndMakeTheDamnThingVisible(f)
            Return True
        End If
        Return False
    End Function

    Private Shared Sub showForm(ByVal key As String, ByVal f As Form)
        _openForms.Item(key) = f
        AddHandler f.Closed, Sub(sender As Object, e As EventArgs)
                                 If _openForms.ContainsKey(key) AndAlso _openForms.Item(key) Is f Then _openForms.Remove(key)
                             End Sub
        f.MdiParent = ApplicationInfo.MainMDIWindow
        f.Show()
    End Sub

    ''' <summary>
    ''' Builds the history folder each time the window refreshes. Kin are looked for among the
    ''' objects of the same type, by the KinIdentifier their handles carry; a handle that comes
    ''' without one is resolved by reading its object, and one that can't be read is left out.
    ''' </summary>
    Private Class KinFolderGenerator
        Implements IRepositoryFolderGenerator

        Private _rep As Repository
        Private _kinIdentifier As String
        Private _typeDescription As String
        Private _description As String

        Public Sub New(ByVal rep As Repository, ByVal ro As RepositoryObject)
            _rep = rep
            _kinIdentifier = ro.KinIdentifier
            _typeDescription = RepositoryObjectTypeDescriptionFactory.TypeDescription(ro)
            _description = ro.Description
        End Sub

        Public Function Generate() As RepositoryFolder Implements IRepositoryFolderGenerator.Generate
            Dim f As New RepositoryFolder("History of " & _description, _rep)
            ' A fixed identifier, so the window's column layout is kept per lineage.
            f.Identifier = "KIN\" & _kinIdentifier
            f.KinIdentifier = f.Identifier

            Dim candidates As RepositoryFolder = _rep.GetObjectsByType(_typeDescription)
            For Each h As RepositoryObjectHandle In candidates.Items
                Try
                    Dim kin As String = h.KinIdentifier
                    If kin = "" Then
                        Dim o As RepositoryObject = _rep.TryGetObject(h)
                        If o Is Nothing Then Continue For
                        kin = o.KinIdentifier
                    End If
                    If kin = _kinIdentifier Then f.Items.Add(h.DeepClone)
                Catch ex As Exception
                    TraceLog.Log(ex, "History: unable to read " & h.Identifier)
                End Try
            Next
            Return f
        End Function

        Public ReadOnly Property Repository() As Repository Implements IRepositoryFolderGenerator.Repository
            Get
                Return _rep
            End Get
        End Property

        Public ReadOnly Property DefaultDisplayColumns() As RepositoryFolderDisplayColumnCollection Implements IRepositoryFolderGenerator.DefaultDisplayColumns
            Get
                Return RepositoryFolderDisplayColumnCollection.DefaultDisplayColumns
            End Get
        End Property

        ''' <summary>
        ''' Newest version first.
        ''' </summary>
        Public ReadOnly Property DefaultSort() As RepositoryFolderDisplayColumnSortOrderCollection Implements IRepositoryFolderGenerator.DefaultSort
            Get
                Return New RepositoryFolderDisplayColumnSortOrderCollection( _
                    New RepositoryFolderDisplayColumnSortOrder(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Created), False))
            End Get
        End Property
    End Class

End Class
