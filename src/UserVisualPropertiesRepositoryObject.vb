''' <summary>
''' Stores each user's visual state in a repository object named after the user name. That state is
''' form and control sizes, locations and visibility kept as mementos, plus session settings.
''' DefaultUserVisualPropertiesRepositoryObject first checks the repository's singleton table, then
''' loads the object, then creates it, and registers the result so later calls reuse it.
''' UserVisualProperties.DefaultProperties reaches the state through that path. PropertiesSet keeps
''' the mementos in a list that is serialized, plus a hashtable keyed by Identifier that is rebuilt
''' lazily from the list. ControlVisualPropertyMemento captures a control's geometry and SetState
''' applies it back.
''' </summary>
Public Class UserVisualPropertiesRepositoryObject : Inherits RepositoryObject

    ''' <summary>
    ''' Key used to find this object in the repository's Singletons table.
    ''' </summary>
    Private Shared _MyType As Type = GetType(UserVisualPropertiesRepositoryObject)

    Public Property Properties() As UserVisualProperties = New UserVisualProperties

    Public Sub New()
        MyBase.New()
        ' Every instance, whether loaded or created, is flagged as a system object through its
        ' repository attributes.
        RepositoryAttributes.System = True
    End Sub

    Protected Sub New(ByVal id As String)
        Me.New()
        Me.Identifier = id
        ' The identifier and the kin identifier are both set to the per-user ID.
        Me.KinIdentifier = id
    End Sub

    ''' <summary>
    ''' Gets the UserVisualProperties Repository Object from the default Repository
    ''' </summary>
    ''' <returns>A UserVisualPropertiesRepositoryObject</returns>
    Public Shared Function DefaultUserVisualPropertiesRepositoryObject() As UserVisualPropertiesRepositoryObject
        Return DefaultUserVisualPropertiesRepositoryObject(Repository.DefaultRepository)
    End Function

    ''' <summary>
    ''' UserVisualProperties aren't currently encrypted.
    ''' </summary>
    Public Overrides Property EncryptionSettings() As EncryptionSettings
        Get
            ' Returns the default value of EncryptionSettings, and the setter discards what it is
            ' given, so no encryption settings travel with this object.
            Dim settings As EncryptionSettings
            Return settings
        End Get
        Set(ByVal value As EncryptionSettings)
        End Set
    End Property

    ''' <summary>
    ''' Gets the UserVisualProperties Repository Object from the specified Repository.
    ''' We use singletons to avoid recursive deserialization of the UserVisualProperties (when for example, a form that depends on a property object is serialized to it).
    ''' </summary>
    ''' <returns>A UserVisualPropertiesRepositoryObject</returns>
    Public Shared Function DefaultUserVisualPropertiesRepositoryObject(ByVal rep As Repository) As UserVisualPropertiesRepositoryObject
        Dim obj As Object = rep.Singletons().Item(_MyType)
        ' A cached singleton wins, so the repository is read at most once per repository until the
        ' singleton entry is removed.
        If obj IsNot Nothing Then Return obj

        Dim uvp As UserVisualPropertiesRepositoryObject = Nothing
        Try
            ' Any exception from the lookup is swallowed and treated the same as not found, which
            ' leads to a fresh object below.
            uvp = rep.GetObject(UserVisualPropertiesRepositoryObjectID())
        Catch ex As Exception
        End Try
        If uvp Is Nothing Then
            uvp = New UserVisualPropertiesRepositoryObject(UserVisualPropertiesRepositoryObjectID)
        End If

        ' Registered before returning, so every later call for this repository gets this same
        ' instance, whether it was loaded or newly created.
        rep.Singletons().Add(uvp)
        Return uvp
    End Function

    Public Shared Function UserVisualPropertiesRepositoryObjectID() As String
        ' The user name is prefixed with no separator; for example, user name "ops" gives
        ' "opsUserVisualProperties".
        Return Environment.UserName & "UserVisualProperties"
    End Function

    Public Shared Function UserVisualPropertiesRepositoryObjectID(ByVal username As String) As String
        Return username & "UserVisualProperties"
    End Function

    ''' <summary>
    ''' Adds no search terms and returns the list unchanged.
    ''' </summary>
    Public Overrides Function AddSearchTerms(ByVal l As System.Collections.Generic.List(Of RepositorySearchAttribute)) As System.Collections.Generic.List(Of RepositorySearchAttribute)
        Return l
    End Function

End Class


Public Class UserVisualProperties
    Public Session As InteractiveSession = New InteractiveSession

    Public VisualProperties As PropertiesSet = New PropertiesSet


    ''' <summary>
    ''' Gets the properties set from the default Repository
    ''' </summary>
    ''' <returns>A UserVisualProperties object from the default Repository</returns>
    Public Shared Function DefaultProperties() As UserVisualProperties
        Return UserVisualPropertiesRepositoryObject.DefaultUserVisualPropertiesRepositoryObject().Properties
    End Function

    ''' <summary>
    ''' Gets the properties set from a specified Repository
    ''' </summary>
    ''' <returns>A UserVisualProperties object from the specified Repository</returns>
    Public Shared Function DefaultProperties(ByVal rep As Repository) As UserVisualProperties
        Return UserVisualPropertiesRepositoryObject.DefaultUserVisualPropertiesRepositoryObject(rep).Properties
    End Function

End Class

Public Class PropertiesSet


    ''' <summary>
    ''' Cap on stored mementos, applied whenever SerializedVisualPropertyMementos is read.
    ''' </summary>
    Const MAX_MEMENTO_COUNT As Integer = 500 'we don't want to go overboard on the size of the repository.

    Private _spmc As New SetPropertyMementoCollection

    ''' <summary>
    ''' Private fields are not written by the XmlSerializer, so this index starts as Nothing after
    ''' loading and is rebuilt from _spmc on first use.
    ''' </summary>
    Private _lookup As Hashtable 'This needs to be reconstituded upon deserialization

    Public Property SerializedVisualPropertyMementos() As SetPropertyMementoCollection
        Get
            ' It is possible that the number of properties could get quite large. 
            ' Restricting the maximum number of properties should insulate us from blowing out the repository 
            ' (although we really should have a way to gc old unused objects).
            If _spmc.Count > MAX_MEMENTO_COUNT Then
                ' Drops the oldest entries from the front. UpdateSet appends at the end, so the
                ' newest survive; for example, 520 entries lose indices 0 to 19, leaving 500.
                _spmc.RemoveRange(0, _spmc.Count - MAX_MEMENTO_COUNT)
            End If
            Return _spmc
        End Get
        Set(ByVal value As SetPropertyMementoCollection)
            _spmc = value
        End Set
    End Property

    Private ReadOnly Property Lookup() As Hashtable
        Get
            If _lookup Is Nothing Then
                ' The index is built from whatever collection _spmc holds at the first access.
                buildLookupAfterDeserialization(_spmc)
            End If
            Return _lookup
        End Get
    End Property

    Private Sub buildLookupAfterDeserialization(ByVal vpc As SetPropertyMementoCollection)
        If vpc Is Nothing Then
            _lookup = New Hashtable
        Else
            _lookup = New Hashtable(vpc.Count)
            For i As Integer = 0 To vpc.Count - 1
                Dim p As SetMemento = Nothing
                Try
                    p = vpc.Item(i)
                    ' Hashtable.Add throws on a duplicate or null identifier. The exception is
                    ' caught and logged, so the first memento with a given identifier stays
                    ' indexed.
                    _lookup.Add(p.Identifier, p)
                Catch ex As Exception
                    TraceLog.LogTrace("Failed to add duplicate VisualPropertyMemento " & p.Identifier)
                End Try
            Next
        End If
    End Sub

    Public Sub UpdateSet(ByVal value As SetMemento)
        Try
            Dim k As String = value.Identifier
            ' Keeps one memento per identifier. A replaced memento is removed from the list and
            ' the new one is appended, so recently updated entries move to the end and outlast the
            ' cap trim.
            If Lookup.Contains(k) Then
                Dim current As SetMemento = CType(Lookup.Item(k), SetMemento)
                Lookup.Item(k) = value
                _spmc.Remove(current)
                _spmc.Add(value)
            Else
                Lookup.Add(k, value)
                _spmc.Add(value)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Function GetMemento(ByVal id As String) As SetMemento
        If Lookup.Contains(id) Then
            ' An unknown identifier gives Nothing.
            Return Lookup.Item(id)
        End If
        Return Nothing
    End Function
End Class

Public Class InteractiveSession
    ''' <summary>
    ''' Editors open in the session, stored with the user's visual state.
    ''' </summary>
    Private _openEditors As New ArrayList
    ''' <summary>
    ''' Backing field for DefaultEncryptionSettings.
    ''' </summary>
    Private _sessionKey As EncryptionSettings

    Public Property OpenEditors() As ArrayList
        Get
            Return _openEditors
        End Get
        Set(ByVal Value As ArrayList)
            _openEditors = Value
        End Set
    End Property

    Public Property DefaultEncryptionSettings() As EncryptionSettings
        Get
            Return _sessionKey
        End Get
        Set(ByVal Value As EncryptionSettings)
            _sessionKey = Value
        End Set
    End Property
End Class


''' <summary>
''' Mementos are held as SetMemento, so the XmlSerializer that stores UserVisualProperties is told
''' every subclass here.
''' </summary>
<System.Xml.Serialization.XmlInclude(GetType(ControlVisualPropertyMemento)), _
 System.Xml.Serialization.XmlInclude(GetType(FormVisualPropertyMemento)), _
 System.Xml.Serialization.XmlInclude(GetType(UserControlHostFormVisualPropertyMemento)), _
 System.Xml.Serialization.XmlInclude(GetType(MainFormVisualPropertyMemento)), _
 System.Xml.Serialization.XmlInclude(GetType(DataSetChartFormMemento)), _
 System.Xml.Serialization.XmlInclude(GetType(DatasetComparisonFormVisualPropertyMemento)), _
 System.Xml.Serialization.XmlInclude(GetType(RuleTreeExplorerSplineFormMemento)), _
 System.Xml.Serialization.XmlInclude(GetType(DataGridHelperVisualPropertyMemento)), _
 System.Xml.Serialization.XmlInclude(GetType(RepositoryFolderControlVisualPropertyMemento)), _
 System.Xml.Serialization.XmlInclude(GetType(SqlCommandControlVisualPropertyMemento)), _
 System.Xml.Serialization.XmlInclude(GetType(LOVCommandControlVisualPropertyMemento)), _
 System.Xml.Serialization.XmlInclude(GetType(DatasetComparisonResultControlVisualPropertyMemento))> _
Public Class SetMemento
    Private _id As String

    Public Overridable Property Identifier() As String
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property
End Class

''' <summary>
''' Carries the identifiers of an old and a new repository object. A Nothing object leaves its
''' handle as Nothing.
''' </summary>
Public Class IVisualPropertyMementoChangeArgs
    Public OldObjectHandle As String
    Public NewObjectHandle As String

    Public Sub New()

    End Sub

    Public Sub New(ByVal newObject As RepositoryObject)
        Me.New()
        If newObject IsNot Nothing Then
            Me.NewObjectHandle = newObject.Identifier
        End If
    End Sub

    Public Sub New(ByVal oldObject As RepositoryObject, ByVal newObject As RepositoryObject)
        Me.New()
        If oldObject IsNot Nothing Then
            Me.OldObjectHandle = oldObject.Identifier
        End If

        If newObject IsNot Nothing Then
            Me.NewObjectHandle = newObject.Identifier
        End If
    End Sub
End Class

''' <summary>
''' Typed wrapper over CollectionBase that holds SetMemento items in insertion order.
''' </summary>
Public Class SetPropertyMementoCollection : Inherits System.Collections.CollectionBase


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal o As SetMemento)
        Me.New()
        Add(o)
    End Sub

    Public Sub New(ByVal o As SetMemento, ByVal o2 As SetMemento)
        Me.New()
        Add(o)
        Add(o2)
    End Sub

    Public Sub New(ByVal o As SetMemento, ByVal o2 As SetMemento, ByVal o3 As SetMemento)
        Me.New()
        Add(o)
        Add(o2)
        Add(o3)
    End Sub

    Default Public Property Item(ByVal index As Integer) As SetMemento
        Get
            Return CType(List(index), SetMemento)
        End Get
        Set(ByVal Value As SetMemento)
            List(index) = Value
        End Set
    End Property

    Public Sub Replace(ByVal oldObj As SetMemento, ByVal newObj As SetMemento)
        For i As Integer = 0 To List.Count - 1
            ' Compares by reference and replaces every matching slot, not just the first.
            If List(i) Is oldObj Then
                List(i) = newObj
            End If
        Next
    End Sub

    Public Sub Remove(ByVal oldObj As SetMemento)
        ' Removes the first matching occurrence; a memento that is not in the list is ignored.
        If List.Contains(oldObj) Then List.Remove(oldObj)
    End Sub

    Public Sub RemoveRange(ByVal index As Integer, ByVal count As Integer)
        ' Works on InnerList, so CollectionBase's OnRemove hooks are not raised for the removed
        ' range.
        InnerList.RemoveRange(index, count)
    End Sub

    Public Sub Add(ByVal o As SetMemento)
        List.Add(o)
    End Sub

End Class


''' <summary>
''' Snapshot of a control's size, location and visibility that can be applied back to the same or a
''' recreated control.
''' </summary>
Public Class ControlVisualPropertyMemento : Inherits SetMemento
    Public Sub New()
    End Sub

    Public Sub New(ByVal c As Control, ByVal id As String)
        Me.New(c)
        Me.Identifier = id
    End Sub

    Public Sub New(ByVal c As Control)
        Me.New()

        ' Size comes from the main MDI window's LastNormalMDIChildSize for the control, not from
        ' c.Size, while location and visibility are read directly.
        Me.Size = ApplicationInfo.MainMDIWindow.LastNormalMDIChildSize(c)
        Me.Location = c.Location
        Me.Visible = c.Visible
    End Sub

    Private _size As Size
    Public Property Size() As Size
        Get
            Return _size
        End Get
        Set(ByVal Value As Size)
            _size = Value
        End Set
    End Property

    Private _location As Point
    Public Property Location() As Point
        Get
            Return _location
        End Get
        Set(ByVal Value As Point)
            _location = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True, so a memento made with the parameterless constructor shows the control
    ''' when applied.
    ''' </summary>
    Public Visible As Boolean = True

    Public Overridable Sub SetState(ByVal c As Control)
        Dim frm As Form = TryCast(c, Form)
        If frm IsNot Nothing Then
            ' A form not yet shown only honours an assigned Location if its StartPosition is
            ' Manual; otherwise Windows Forms positions it itself.
            If Not c.Visible AndAlso Me.Visible Then
                DirectCast(c, Form).StartPosition = FormStartPosition.Manual
            End If
        End If
        c.Size = Me.Size
        c.Location = Me.Location
        c.Visible = Me.Visible

        If frm IsNot Nothing Then
            ' After restoring geometry, the form is passed to
            ' FormHelper.MoveFormIfItOverhangsMDIParent.
            FormHelper.MoveFormIfItOverhangsMDIParent(frm)
        End If
    End Sub

    ''' <summary>
    ''' Applies only size and location, leaving visibility and start position as they are.
    ''' </summary>
    Public Sub SetRectangle(ByVal c As Control)
        c.Size = Me.Size
        c.Location = Me.Location
    End Sub
End Class
