' Defines the abstract base for repository objects, the handle type that refers to them by
' identifier, and a typed collection of handles. Each object gets a fresh GUID identifier and a
' kin identifier that starts equal to it. Cloning issues a new identifier but keeps the kin
' identifier, so copies stay grouped as kin until BreakKin. Dates and owner default to the moment
' and user of construction, and new objects start in the Added state. Handles carry identifier,
' kin identifier and description, compare equal by identifier alone, and are resolved back to
' objects through a Repository.
Imports System.Xml.Serialization

Public MustInherit Class RepositoryObject
    Implements ICloneable

    '------------------------------------------------------------------------------
    'Identity and Status mechanisms

    Private _identifier As String = RepositoryObject.GenerateId()  'The internal identifier of the repository object
    ''' <summary>
    ''' Field initializers run in declaration order, so _identifier is already set here and a new
    ''' object's kin id equals its own GUID.
    ''' </summary>
    Private _kinIdentifier As String = _identifier  'The cross-kin identifier (usually the same as the internal, if not a copy or imported object);
    Private _description As String   'Describes the repository object
    Private _creationDate As DateTime = Now 'The creation date of the repository object
    Private _modifiedDate As DateTime = Now 'The last modified date of the repository object
    ''' <summary>
    ''' Evaluated when the object is constructed, so the owner is the environment user of the
    ''' process that created it, not of whoever later saves it.
    ''' </summary>
    Private _owner As String = GetCurrentUsername()     'What Persona/system-user owns this particular repository object

    Public Property Identifier() As String
        Get
            Return _identifier
        End Get
        Set(ByVal Value As String)
            _identifier = Value
        End Set
    End Property

    Public Property KinIdentifier() As String
        Get
            Return _kinIdentifier
        End Get
        Set(ByVal Value As String)
            _kinIdentifier = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal Value As String)
            _description = Value
        End Set
    End Property

    Public Property CreationDate() As DateTime
        Get
            Return _creationDate
        End Get
        Set(ByVal Value As DateTime)
            _creationDate = Value
        End Set
    End Property

    Public Property ModifiedDate() As DateTime
        Get
            Return _modifiedDate
        End Get
        Set(ByVal Value As DateTime)
            _modifiedDate = Value
        End Set
    End Property

    '------------------------------------------------------------------------------
    'A.P.I helper functions

    Shared Function GetCurrentUsername() As String
        ' Environment.UserName gives the user name associated with the current thread, without
        ' domain.
        GetCurrentUsername = Environment.UserName
    End Function

    Property Owner() As String
        Get
            Return _owner
        End Get
        Set(ByVal Value As String)
            _owner = Value
        End Set
    End Property

    '------------------------------------------------------------------------------
    'Object Persistance State (not directly persisted)

    Private _objectState As PersistanceStatus = PersistanceStatus.Added

    ''' <summary>
    ''' Not written to XML, so a deserialized object starts with the field default Added unless the
    ''' loader sets the state; the description controls use Added to refuse dragging and renaming.
    ''' </summary>
    <XmlIgnore()> _
    Property ObjectState() As PersistanceStatus
        Get
            Return _objectState
        End Get
        Set(ByVal Value As PersistanceStatus)
            _objectState = Value
        End Set
    End Property

    '------------------------------------------------------------------------------
    'Attributes

    <XmlIgnore()> _
    Public RepositoryAttributes As New RepositoryObjectAttributes

    '------------------------------------------------------------------------------
    'Encryption

    Private _encryptionSettings As EncryptionSettings

    ''' <summary>
    ''' Overridable so subclasses may compute or store encryption settings differently; excluded
    ''' from XML serialization.
    ''' </summary>
    <XmlIgnore()> _
    Overridable Property EncryptionSettings() As EncryptionSettings
        Get
            Return _encryptionSettings
        End Get
        Set(ByVal Value As EncryptionSettings)
            _encryptionSettings = Value
        End Set
    End Property

    '------------------------------------------------------------------------------
    'Parentage (currently for fine grained tests)

    Private _parentId As String

    ''' <summary>
    ''' Excluded from XML serialization; holds only an identifier string, not a reference to the
    ''' parent object.
    ''' </summary>
    <XmlIgnore()> _
    Overridable Property ParentIdentifier() As String
        Get
            Return _parentId
        End Get
        Set(ByVal Value As String)
            _parentId = Value
        End Set
    End Property


    '------------------------------------------------------------------------------
    'The owner repository

    Private _rep As Repository

    <XmlIgnore()> _
    Property Repository() As Repository
        Get
            ' Falls back to the default repository whenever no repository was assigned, so setting
            ' Nothing restores the fallback rather than leaving the object without one.
            If _rep IsNot Nothing Then Return _rep
            Return Replay.Repository.DefaultRepository
        End Get
        Set(ByVal Value As Repository)
            _rep = Value
        End Set
    End Property

    '------------------------------------------------------------------------------
    'Public A.P.I

    Function CreateHandle() As RepositoryObjectHandle
        ' The handle copies identifier, kin identifier and description at the time of the call;
        ' later edits to this object do not change the handle.
        Return New RepositoryObjectHandle(Me)
    End Function

    '------------------------------------------------------------------------------
    'Cloning and Kin

    Protected Function RepositoryObjectBaseClone() As Object
        ' MemberwiseClone is shallow, so reference fields such as encryption settings, parent id
        ' and owning repository are shared with the original until the identity fields below are
        ' reset.
        Dim myClone As RepositoryObject = CType(Me.MemberwiseClone(), RepositoryObject)
        myClone.Identifier = GenerateId()
        myClone.CreationDate = Now()
        myClone.ModifiedDate = myClone.CreationDate
        myClone.Owner = GetCurrentUsername()
        ' The clone keeps the original's kin identifier, which is what makes it kin of the source
        ' object.
        myClone.KinIdentifier = KinIdentifier
        ' A clone counts as a new, unsaved object regardless of the original's persistence state.
        myClone.ObjectState = PersistanceStatus.Added
        ' Without this, the memberwise copy would share one attributes instance between original
        ' and clone; when the original has none, the clone keeps Nothing too.
        If RepositoryAttributes IsNot Nothing Then
            myClone.RepositoryAttributes = New RepositoryObjectAttributes
            myClone.RepositoryAttributes.System = RepositoryAttributes.System
            myClone.RepositoryAttributes.Version = RepositoryAttributes.Version
        End If
        Return myClone
    End Function

    ''' <summary>
    ''' Subclasses override this to copy their own members, typically starting from
    ''' RepositoryObjectBaseClone so the identity reset above still applies.
    ''' </summary>
    Overridable Function Clone() As Object Implements ICloneable.Clone
        Return RepositoryObjectBaseClone()
    End Function

    ''' <summary>
    ''' Making the kin id equal the object's own identifier detaches it from its previous kin group
    ''' and starts a new one headed by itself.
    ''' </summary>
    Overridable Sub BreakKin()
        KinIdentifier = Identifier
    End Sub

    '------------------------------------------------------------------------------
    'Utility generators for internal and kin IDs

    Public Shared Function GenerateId() As String
        ' GUID in the default 36-character hyphenated form, unique per call.
        Return System.Guid.NewGuid().ToString()
    End Function

    ''' <summary>
    ''' The result depends only on the input string, so objects imported from the same source text
    ''' can be given the same kin identifier.
    ''' </summary>
    Public Shared Function GenerateKinIdByHash(ByVal inputHash As String) As String
        Return HashHelper.GetMd5HashHexString(inputHash)
    End Function

    '------------------------------------------------------------------------------
    ' References - implicit and explicit. This function doesnt work for an implicit
    ' reference as it doesnt know the context.

    Overridable Function References() As RepositoryObjectHandleCollection
        ' The base object declares no explicit references and returns a new empty collection each
        ' call; subclasses override to list what they point to.
        Return New RepositoryObjectHandleCollection()
    End Function

    '------------------------------------------------------------------------------
    'Search A.P.I

    Public Shared Function BasicSearchTerms(ByVal ro As RepositoryObject, ByVal l As List(Of RepositorySearchAttribute)) As List(Of RepositorySearchAttribute)

        ' Appends five terms to the caller's list, in the order description, created, modified,
        ' owner and type, and returns that same list rather than a copy.
        Dim kt As SearchTermFactory.KnownKeyTerms

        kt = SearchTermFactory.KnownKeyTerms.Description
        SearchTermFactory.AddTerms(l, kt, ro.Description)

        kt = SearchTermFactory.KnownKeyTerms.Created
        SearchTermFactory.AddTerms(l, kt, ro.CreationDate)

        kt = SearchTermFactory.KnownKeyTerms.Modified
        SearchTermFactory.AddTerms(l, kt, ro.ModifiedDate)

        kt = SearchTermFactory.KnownKeyTerms.Owner
        SearchTermFactory.AddTerms(l, kt, ro.Owner)

        kt = SearchTermFactory.KnownKeyTerms.Type
        ' The type term comes from RepositoryObjectTypeDescriptionFactory, so it reflects the
        ' runtime type of ro, not of this base class.
        SearchTermFactory.AddTerms(l, kt, RepositoryObjectTypeDescriptionFactory.TypeDescription(ro))

        Return l

    End Function

    ''' <summary>
    ''' Subclasses override this to add their own terms, and can call BasicSearchTerms to keep the
    ''' common ones.
    ''' </summary>
    Overridable Function AddSearchTerms(ByVal l As List(Of RepositorySearchAttribute)) As List(Of RepositorySearchAttribute)
        Return BasicSearchTerms(Me, l)
    End Function

    '------------------------------------------------------------------------------
    'String Persistance delegation (temporary placeholder)

    Overridable Sub Persist()
        ' Goes through the Repository property, so an object with no assigned repository is
        ' persisted to the default repository.
        Repository.Persist(Me)
    End Sub

    Overridable ReadOnly Property IsMutable() As Boolean
        Get
            ' Base objects report themselves as immutable; MutableRepositoryObject overrides this
            ' to return True.
            Return False
        End Get
    End Property

End Class

''' <summary>
''' Holds the system flag and version number that cloning copies into a fresh instance for the
''' clone.
''' </summary>
Public Class RepositoryObjectAttributes

    Public System As Boolean
    Public Version As Integer

    ''' <summary>
    ''' Maps a flag to 1 or 0, for example True gives 1; it does not read this instance's fields.
    ''' </summary>
    Function AttributeValue(ByVal attribute As Boolean) As Integer
        If attribute = True Then
            Return 1
        Else
            Return 0
        End If

    End Function

End Class

''' <summary>
''' Base for repository objects that report IsMutable as True; it adds no state of its own.
''' </summary>
Public MustInherit Class MutableRepositoryObject
    Inherits RepositoryObject

    Sub New()
    End Sub

    Overrides ReadOnly Property IsMutable() As Boolean
        Get
            Return True
        End Get
    End Property
End Class


<Serializable()> _
Public Class RepositoryObjectHandle
    Implements ICloneable

    Private _id As String
    Private _kinId As String
    Private _desc As String

    ''' <summary>
    ''' Leaves identifier, kin identifier and description as Nothing until set through the
    ''' properties.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' Creates a handle for a new identity: a fresh GUID is used both as identifier and as kin
    ''' identifier, matching a newly built object.
    ''' </summary>
    Sub New(ByVal description As String)
        _desc = description
        _id = RepositoryObject.GenerateId()
        _kinId = _id
    End Sub

    ''' <summary>
    ''' Kin identifier stays Nothing with this constructor.
    ''' </summary>
    Sub New(ByVal id As String, ByVal description As String)
        _id = id
        _desc = description
    End Sub

    Sub New(ByVal id As String, ByVal kin_id As String, ByVal description As String)
        _id = id
        _kinId = kin_id
        _desc = description
    End Sub

    ''' <summary>
    ''' Takes identity from the object but lets the caller supply a different description.
    ''' </summary>
    Sub New(ByVal ro As RepositoryObject, ByVal description As String)
        _id = ro.Identifier
        _kinId = ro.KinIdentifier
        _desc = description
    End Sub

    Sub New(ByVal ro As RepositoryObject)
        _id = ro.Identifier
        _kinId = ro.KinIdentifier
        _desc = ro.Description
    End Sub

    Property Identifier() As String
        Get
            Return _id
        End Get
        Set(ByVal Value As String)
            _id = Value
        End Set
    End Property

    Property KinIdentifier() As String
        Get
            Return _kinId
        End Get
        Set(ByVal Value As String)
            _kinId = Value
        End Set
    End Property

    Property Description() As String
        Get
            Return _desc
        End Get
        Set(ByVal Value As String)
            _desc = Value
        End Set
    End Property

    ''' <summary>
    ''' Every field is a string, and strings are immutable, so a memberwise copy already yields an
    ''' independent handle.
    ''' </summary>
    Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    Function DeepClone() As RepositoryObjectHandle
        ' Produces the same memberwise copy as Clone, only typed as a handle.
        Return DirectCast(Me.MemberwiseClone, RepositoryObjectHandle)
    End Function

    Function GetObject(ByVal rep As Repository) As RepositoryObject
        ' Looks up by Identifier alone in the given repository; kin identifier and description
        ' play no part.
        Return rep.GetObject(Identifier)
    End Function

    ''' <summary>
    ''' A handle equals another handle or a repository object when their identifiers match; any
    ''' other type, including Nothing, gives False.
    ''' </summary>
    Overrides Function Equals(ByVal obj As Object) As Boolean
        If TypeOf (obj) Is RepositoryObjectHandle Then
            Return Equals(DirectCast(obj, RepositoryObjectHandle))
        End If
        If TypeOf (obj) Is RepositoryObject Then
            Return Equals(DirectCast(obj, RepositoryObject))
        End If
        Return False
    End Function

    Overloads Function Equals(ByVal hand As RepositoryObjectHandle) As Boolean
        Return hand.Identifier = Identifier
    End Function

    Overloads Function Equals(ByVal ro As RepositoryObject) As Boolean
        Return ro.Identifier = Identifier
    End Function

    ''' <summary>
    ''' Reverse of the constructor taking an object: pushes this handle's description, identifier
    ''' and kin identifier onto ro.
    ''' </summary>
    Sub Overwrite(ByVal ro As RepositoryObject)
        ro.Description = Description
        ro.Identifier = Identifier
        ro.KinIdentifier = KinIdentifier
    End Sub

End Class

''' <summary>
''' A typed list of handles built on CollectionBase, used among other things as the payload dragged
''' between controls.
''' </summary>
<Serializable()> Public Class RepositoryObjectHandleCollection
    Inherits System.Collections.CollectionBase

    Sub New()
    End Sub

    Sub New(ByVal ro As RepositoryObject)
        ' Wraps the object in a new handle and delegates to the single-handle constructor.
        MyClass.New(New RepositoryObjectHandle(ro))
    End Sub

    Sub New(ByVal hand As RepositoryObjectHandle)
        Me.New()
        List.Add(hand)
    End Sub

    ''' <summary>
    ''' A Nothing handle is silently skipped here, unlike Insert and the Item setter which pass
    ''' values straight to the list.
    ''' </summary>
    Public Sub Add(ByVal value As RepositoryObjectHandle)
        If value Is Nothing Then
            Return
        End If
        List.Add(DirectCast(value, Object))
    End Sub

    Sub New(ByVal hands As RepositoryObjectHandleCollection)
        Me.New()
        Add(hands)
    End Sub

    ''' <summary>
    ''' Copies each handle reference from another collection in order; a Nothing collection is
    ''' ignored and Nothing entries are dropped by the single-item Add.
    ''' </summary>
    Sub Add(ByVal value As RepositoryObjectHandleCollection)
        If value Is Nothing Then
            Return
        End If
        Dim hand As RepositoryObjectHandle
        For Each hand In value
            Add(hand)
        Next hand
    End Sub

    Sub Insert(ByVal index As Integer, ByVal value As RepositoryObjectHandle)
        List.Insert(index, value)
    End Sub

    ''' <summary>
    ''' Advancing index keeps the inserted handles in their original order; inserting [x,y] at 1
    ''' into [a,b] gives [a,x,y,b].
    ''' </summary>
    Sub Insert(ByVal index As Integer, ByVal values As RepositoryObjectHandleCollection)
        Dim hand As RepositoryObjectHandle
        For Each hand In values
            Insert(index, hand)
            index += 1
        Next hand
    End Sub

    Public Default Property Item(ByVal index As Integer) As RepositoryObjectHandle
        Get
            Return CType(List(index), RepositoryObjectHandle)
        End Get
        Set(ByVal Value As RepositoryObjectHandle)
            List(index) = DirectCast(Value, Object)
        End Set
    End Property

    Sub Remove(ByVal value As RepositoryObjectHandle)
        List.Remove(value)
    End Sub

    ''' <summary>
    ''' Each RemoveAt shifts later items down, so the same index is reused; start 1 with count 2 on
    ''' [a,b,c,d] removes b then c, leaving [a,d]; a count of zero or less removes nothing.
    ''' </summary>
    Sub Remove(ByVal startIndex As Integer, ByVal count As Integer)
        While count > 0
            List.RemoveAt(startIndex)
            count -= 1
        End While
    End Sub

    Sub IncrementPosition(ByVal index As Integer)
        CollectionHelper.IncrementPosition(List, index)
    End Sub

    Sub DecrementPosition(ByVal index As Integer)
        CollectionHelper.DecrementPosition(List, index)
    End Sub

    Function IndexOf(ByVal hand As RepositoryObjectHandle) As Integer
        ' The underlying list compares with Equals, so a different handle instance with the same
        ' Identifier is found too; Remove matches the same way.
        Return List.IndexOf(hand)
    End Function

    Function GetIdentifiers() As String()
        ' For an empty collection this asks for range 0 to -1, which yields an empty array.
        Return GetIdentifiers(0, Count - 1)
    End Function

    ''' <summary>
    ''' Both ends are inclusive; VB array bounds are upper bounds, so range 2 to 4 sizes the array 0
    ''' to 2 and fills it with three identifiers.
    ''' </summary>
    Function GetIdentifiers(ByVal startRange As Integer, ByVal endRange As Integer) As String()
        Dim res(endRange - startRange) As String
        Dim i As Integer = 0
        Dim k As Integer
        For k = startRange To endRange
            res(i) = Me(k).Identifier
            i += 1
        Next
        Return res
    End Function

    ''' <summary>
    ''' Builds a new collection of cloned handles, so changing a handle in the copy leaves the
    ''' original's handles untouched.
    ''' </summary>
    Function DeepClone() As RepositoryObjectHandleCollection
        Dim c As New RepositoryObjectHandleCollection
        Dim h As RepositoryObjectHandle
        For Each h In Me
            c.Add(CType(h.Clone, RepositoryObjectHandle))
        Next
        Return c
    End Function

End Class
