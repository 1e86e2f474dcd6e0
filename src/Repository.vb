Option Strict On
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization

''' <summary>
''' The store of every repository object (data sources, commands and results, folders, charts,
''' passphrases...), kept in the tables of BuildRepository*.sql inside the database of DataSource.
''' </summary>
''' <remarks>
''' One row of REP_OBJECT per object: the object as the shared Serializer writes it, compressed and,
''' when its EncryptionSettings name a passphrase, encrypted (SerializationHelper), plus the columns
''' the XML leaves out (ObjectState, RepositoryAttributes, EncryptionSettings, ParentIdentifier) or
''' that listing needs without decrypting. REP_ATTRIBUTE holds each object's search terms and
''' REP_REFERENCE what it refers to. Every SQL statement takes its values as parameters, through the
''' DataSource's DataAccessFactory, and each call works on a connection of its own that it closes.
''' Rows read are kept in a cache, so GetObject deserializes a new instance each time without going
''' back to the database.
''' </remarks>
Public Class Repository

#Region " Shared "

    ''' <summary>
    ''' The value STRUCTURE_VERSION has in REP_STRUCTURE when the tables are those this class uses.
    ''' </summary>
    Private Const StructureVersion As String = "1"

    Private Shared _defaultRepository As Repository
    ''' <summary>
    ''' The repository the program is connected to; RepositoryObject.Repository falls back to it.
    ''' </summary>
    Public Shared Property DefaultRepository() As Repository
        Get
            Return _defaultRepository
        End Get
        Set(ByVal value As Repository)
            _defaultRepository = value
        End Set
    End Property

    Private Shared _passwordProvider As IPasswordProvider
    ''' <summary>
    ''' Asked for a passphrase the first time an object encrypted with it is read or written.
    ''' </summary>
    Public Shared Property PasswordProvider() As IPasswordProvider
        Get
            Return _passwordProvider
        End Get
        Set(ByVal value As IPasswordProvider)
            _passwordProvider = value
        End Set
    End Property

    Private Shared _serializer As XmlSerializer
    Private Shared ReadOnly _serializerLock As New Object

    ''' <summary>
    ''' The one serializer of repository objects, built on first use (it is slow to build). The root
    ''' type is RepositoryObject; the extra types are every concrete RepositoryObject subclass of this
    ''' assembly and, as objects hold members typed by other MustInherit classes (DataSourcePath,
    ''' SqlExpression, RuleTreeCondition...), every concrete class below those too.
    ''' </summary>
    Public Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            SyncLock _serializerLock
                If _serializer Is Nothing Then
                    Try
                        _serializer = New XmlSerializer(GetType(RepositoryObject), ExtraTypes())
                    Catch ex As InvalidOperationException
                        _serializer = New XmlSerializer(GetType(RepositoryObject), SerializableTypes(ExtraTypes()))
                    End Try
                End If
                Return _serializer
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' XmlSerializer takes only public types that it can construct, so Friend classes and classes
    ''' without a public parameterless constructor are left out (and can't be stored).
    ''' </summary>
    Private Shared Function ExtraTypes() As Type()
        Dim asm As Assembly = GetType(RepositoryObject).Assembly
        Dim all As Type()
        Try
            all = asm.GetTypes()
        Catch ex As ReflectionTypeLoadException
            all = ex.Types
        End Try
        Dim l As New List(Of Type)
        For Each t As Type In all
            If t Is Nothing OrElse Not t.IsClass OrElse t.IsAbstract OrElse Not t.IsVisible _
                OrElse t.ContainsGenericParameters OrElse t.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
            Dim ancestor As Type = t.BaseType
            While ancestor IsNot Nothing
                If ancestor.IsAbstract AndAlso ancestor.Assembly Is asm Then
                    l.Add(t)
                    Exit While
                End If
                ancestor = ancestor.BaseType
            End While
        Next
        Return l.ToArray()
    End Function

    ''' <summary>
    ''' The types XmlSerializer takes one by one: a class it rejects would otherwise stop every
    ''' object from being stored. Those left out are logged, and storing one of them fails.
    ''' </summary>
    Private Shared Function SerializableTypes(ByVal types As Type()) As Type()
        Dim l As New List(Of Type)
        For Each t As Type In types
            Try
                Dim probe As New XmlSerializer(t)
                l.Add(t)
            Catch ex As InvalidOperationException
                TraceLog.Log(ex, t.FullName & " can't be stored in a repository")
            End Try
        Next
        Return l.ToArray()
    End Function

    ''' <summary>
    ''' Keeps the licence key the installer was given, as a line added to Preferences.ini beside the
    ''' program (the file the installer has just written). Nothing reads it back.
    ''' </summary>
    Public Shared Sub SavePreferences(ByVal key As String)
        Dim folder As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        File.AppendAllText(Path.Combine(folder, "Preferences.ini"), key & Environment.NewLine)
    End Sub

#End Region

#Region " Construction, data source, structure "

    Private ReadOnly _ds As DataSource

    ''' <summary>
    ''' Binds to the data source without touching its database, so it can't fail on a connection.
    ''' The first repository made in the process builds the Serializer (MainForm_Load makes one
    ''' early for just that); a failure to build it throws here.
    ''' </summary>
    Public Sub New(ByVal ds As DataSource)
        _ds = ds
        Dim ser As XmlSerializer = Serializer
    End Sub

    Public ReadOnly Property DataSource() As DataSource
        Get
            Return _ds
        End Get
    End Property

    ''' <summary>
    ''' The data source's description, or its ToString (kind and location) when it has none.
    ''' </summary>
    Public ReadOnly Property Description() As String
        Get
            If _ds Is Nothing Then Return Nothing
            If _ds.Description <> "" Then Return _ds.Description
            Return _ds.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Connects (which may ask for the data source's password) and checks that the database holds a
    ''' repository of this version. Throws when it doesn't or can't be reached.
    ''' </summary>
    Public Sub VerifyStructure()
        Dim dt As DataTable
        Try
            dt = Query("SELECT STRUCT_VALUE FROM REP_STRUCTURE WHERE STRUCT_KEY = ?", "STRUCTURE_VERSION")
        Catch ex As PasswordChallengeCancelledException
            Throw
        Catch ex As Exception
            Throw New ApplicationException(Description & " is not a repository or can't be opened: " & ex.Message, ex)
        End Try
        If dt.Rows.Count = 0 OrElse Text(dt.Rows(0)(0)) <> StructureVersion Then
            Throw New ApplicationException(Description & " does not hold a version " & StructureVersion & " repository")
        End If
    End Sub

    ''' <summary>
    ''' Lets go of the database (pooled connections, and with them an embedded file) and of the
    ''' cached rows. Passphrases stay known.
    ''' </summary>
    Public Sub ReleaseDataSource()
        ClearCache()
        If _ds Is Nothing Then Return
        Dim acc As DataAccessFactory = _ds.AccessFactory()
        If acc IsNot Nothing Then acc.ReleaseObjectPool()
    End Sub

#End Region

#Region " Events, defaults, singletons "

    ''' <summary>
    ''' Raised once per object after it was stored, renamed or deleted.
    ''' </summary>
    Public Event ObjectChanged(ByVal sender As Repository, ByVal e As ObjectChangedEventArgs)

    Public Class ObjectChangedEventArgs
        Inherits EventArgs

        Private ReadOnly _hand As RepositoryObjectHandle

        Public Sub New(ByVal hand As RepositoryObjectHandle)
            _hand = hand
        End Sub

        Public ReadOnly Property ObjectHandle() As RepositoryObjectHandle
            Get
                Return _hand
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A handler's failure is only logged: the change it reports has already been made.
    ''' </summary>
    Private Sub raiseObjectChanged(ByVal hand As RepositoryObjectHandle)
        Try
            RaiseEvent ObjectChanged(Me, New ObjectChangedEventArgs(hand))
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private _defaultEncryptionSettings As EncryptionSettings

    ''' <summary>
    ''' Given, when they are stored, to new objects whose own settings are empty.
    ''' </summary>
    Public Property DefaultEncryptionSettings() As EncryptionSettings
        Get
            Return _defaultEncryptionSettings
        End Get
        Set(ByVal value As EncryptionSettings)
            _defaultEncryptionSettings = value
        End Set
    End Property

    Private ReadOnly _singletons As New RepositorySingletons

    ''' <summary>
    ''' One live instance per type for this repository (the user's visual properties).
    ''' </summary>
    Public Function Singletons() As RepositorySingletons
        Return _singletons
    End Function

#End Region

#Region " Reading objects "

    Public Function GetObject(ByVal hand As RepositoryObjectHandle) As RepositoryObject
        If hand Is Nothing Then Throw New ArgumentNullException("hand")
        Return GetObject(hand.Identifier)
    End Function

    ''' <summary>
    ''' A new instance of the stored object, decrypted (asking for its passphrase once) and with
    ''' Repository set. Throws when there is no such object.
    ''' </summary>
    ''' <exception cref="InvalidPasswordException">The passphrase given was wrong.</exception>
    ''' <exception cref="PasswordChallengeCancelledException">The passphrase was not given.</exception>
    Public Function GetObject(ByVal identifier As String) As RepositoryObject
        Dim ro As RepositoryObject = TryGetObject(identifier)
        If ro Is Nothing Then
            Throw New ArgumentException("There is no object " & identifier & " in the repository " & Description)
        End If
        Return ro
    End Function

    Public Function TryGetObject(ByVal hand As RepositoryObjectHandle) As RepositoryObject
        If hand Is Nothing Then Return Nothing
        Return TryGetObject(hand.Identifier)
    End Function

    ''' <summary>
    ''' As GetObject, but Nothing when there is no such object. Other failures still throw.
    ''' </summary>
    Public Function TryGetObject(ByVal identifier As String) As RepositoryObject
        If identifier Is Nothing Then Return Nothing
        Dim so As StoredObject = readStoredObject(identifier)
        If so Is Nothing Then Return Nothing

        Dim password As String = Nothing
        If so.PassphraseId IsNot Nothing Then password = passphrase(so.PassphraseHandle)
        Dim ro As RepositoryObject = deserialize(so, password)

        ro.Repository = Me
        ro.ObjectState = PersistanceStatus.Unchanged
        ro.ParentIdentifier = so.ParentId
        ro.RepositoryAttributes.System = so.System
        ro.RepositoryAttributes.Version = so.Version
        If so.PassphraseId IsNot Nothing Then ro.EncryptionSettings = New EncryptionSettings(so.PassphraseHandle, so.Cypher)
        Return ro
    End Function

    ''' <summary>
    ''' The objects that exist; handles of missing objects are skipped.
    ''' </summary>
    Public Function GetObjects(ByVal hands As RepositoryObjectHandleCollection) As RepositoryObjectCollection
        Dim col As New RepositoryObjectCollection
        For Each hand As RepositoryObjectHandle In hands
            Dim ro As RepositoryObject = TryGetObject(hand)
            If ro IsNot Nothing Then col.Add(ro)
        Next
        Return col
    End Function

    Private Shared Function deserialize(ByVal so As StoredObject, ByVal password As String) As RepositoryObject
        Dim enc As SymmetricAlgorithmFactory = Nothing
        If so.PassphraseId IsNot Nothing Then enc = New SymmetricAlgorithmFactory(so.Cypher, password, so.Salt, so.IV)
        Dim comp As New CompressionFactory
        comp.CompressionMethod = so.Compression
        Return CType(SerializationHelper.Deserialize(Serializer, New MemoryStream(so.Data), comp, enc, so.Method), RepositoryObject)
    End Function

#End Region

#Region " Storing objects "

    Public Sub Persist(ByVal ro As RepositoryObject)
        Persist(New RepositoryObjectCollection(ro))
    End Sub

    ''' <summary>
    ''' Stores the objects in one transaction (all or none), with their search terms and references,
    ''' then raises ObjectChanged for each. ModifiedDate becomes now; a new object with empty
    ''' encryption settings takes DefaultEncryptionSettings.
    ''' </summary>
    Public Sub Persist(ByVal col As RepositoryObjectCollection)
        persistObjects(col, True)
    End Sub

    ''' <summary>
    ''' Every object is turned into its row before the transaction starts, so a passphrase prompt
    ''' never waits with the database held.
    ''' </summary>
    Private Sub persistObjects(ByVal col As RepositoryObjectCollection, ByVal touch As Boolean)
        Dim rows As New List(Of StoredObject)
        For Each ro As RepositoryObject In col
            If touch Then ro.ModifiedDate = Now
            If ro.ObjectState = PersistanceStatus.Added AndAlso ro.EncryptionSettings.IsEmpty Then
                ro.EncryptionSettings = DefaultEncryptionSettings
            End If
            rows.Add(toStoredObject(ro))
        Next

        Dim acc As DataAccessFactory = _ds.AccessFactory()
        Dim txn As IDbTransaction = acc.BeginNewTransaction()
        Try
            For Each so As StoredObject In rows
                writeStoredObject(txn, acc, so)
            Next
            DataAccessFactory.CommitAndClose(txn)
        Catch ex As Exception
            DataAccessFactory.TryRollbackAndClose(txn)
            Throw
        End Try

        For i As Integer = 0 To col.Count - 1
            col(i).Repository = Me
            col(i).ObjectState = PersistanceStatus.Unchanged
            rows(i).Attributes = Nothing
            rows(i).References = Nothing
            cacheStoredObject(rows(i))
        Next
        For Each ro As RepositoryObject In col
            raiseObjectChanged(New RepositoryObjectHandle(ro))
        Next
    End Sub

    Private Function toStoredObject(ByVal ro As RepositoryObject) As StoredObject
        Dim so As New StoredObject
        so.Id = ro.Identifier
        so.KinId = ro.KinIdentifier
        so.Description = StringHelper.SubString(ro.Description, 1024)
        Try
            so.ObjectType = RepositoryObjectTypeDescriptionFactory.TypeDescription(ro)
        Catch ex As ArgumentException
            so.ObjectType = Nothing 'a type with no description is neither listed nor searched
        End Try
        so.ClassName = ro.GetType().FullName
        so.Owner = StringHelper.SubString(ro.Owner, 255)
        so.Created = ro.CreationDate
        so.Modified = ro.ModifiedDate
        so.ParentId = ro.ParentIdentifier
        so.System = ro.RepositoryAttributes.System
        so.Version = ro.RepositoryAttributes.Version

        Dim enc As SymmetricAlgorithmFactory = Nothing
        Dim es As EncryptionSettings = ro.EncryptionSettings
        If Not es.IsEmpty Then
            enc = New SymmetricAlgorithmFactory(es.Cypher, passphrase(es.PassphraseHandle))
            so.PassphraseId = es.PassphraseHandle.Identifier
            so.PassphraseDescription = es.PassphraseHandle.Description
            so.Cypher = es.Cypher
            so.Salt = enc.SaltString
            so.IV = enc.IVString
        End If
        Dim comp As New CompressionFactory
        so.Compression = comp.CompressionMethod
        Dim ms As New MemoryStream
        Dim stat As SerializationHelper.SerializationStatistics = SerializationHelper.Serialize(ro, Serializer, ms, comp, enc)
        so.Data = ms.ToArray()
        so.Method = stat.SerializationMethod
        so.SizeCompressed = stat.SizeCompressed
        so.SizeUncompressed = stat.SizeUncompressed

        Dim terms As New List(Of RepositorySearchAttribute)
        Try
            terms = ro.AddSearchTerms(terms)
        Catch ex As Exception
            TraceLog.Log(ex, "Search terms of " & so.Id & " are incomplete")
        End Try
        so.Attributes = New List(Of String())
        If terms IsNot Nothing Then
            For Each a As RepositorySearchAttribute In terms
                If a IsNot Nothing AndAlso a.KeyTerm IsNot Nothing Then
                    Dim valueSearch As String = Nothing
                    If a.ValueTerm IsNot Nothing Then valueSearch = a.ValueSearchTerm
                    so.Attributes.Add(New String() {a.KeyTerm, a.ValueTerm, a.KeySearchTerm, valueSearch})
                End If
            Next
        End If

        ' Folders list their items through IReferencesMap; other objects through References. The
        ' passphrase an object is encrypted with is one of its references too, so it can't be
        ' deleted from under the object and goes along on export.
        Dim refs As RepositoryObjectHandleCollection
        If TypeOf ro Is IReferencesMap Then
            refs = DirectCast(ro, IReferencesMap).References()
        Else
            refs = ro.References()
        End If
        so.References = New List(Of String)
        If refs IsNot Nothing Then
            For Each hand As RepositoryObjectHandle In refs
                If hand IsNot Nothing Then addReference(so, hand.Identifier)
            Next
        End If
        addReference(so, so.PassphraseId)
        Return so
    End Function

    Private Shared Sub addReference(ByVal so As StoredObject, ByVal id As String)
        If id IsNot Nothing AndAlso id <> so.Id AndAlso Not so.References.Contains(id) Then so.References.Add(id)
    End Sub

    ''' <summary>
    ''' Replaces whatever is stored under the row's id with the row, its attributes and references.
    ''' </summary>
    Private Shared Sub writeStoredObject(ByVal txn As IDbTransaction, ByVal acc As DataAccessFactory, ByVal so As StoredObject)
        Execute(txn, acc, "DELETE FROM REP_ATTRIBUTE WHERE OBJ_ID = ?", so.Id)
        Execute(txn, acc, "DELETE FROM REP_REFERENCE WHERE OBJ_ID = ?", so.Id)
        Execute(txn, acc, "DELETE FROM REP_OBJECT WHERE OBJ_ID = ?", so.Id)
        Dim systemFlag As Integer = 0
        If so.System Then systemFlag = 1
        Dim cypher As Object = Nothing
        If so.PassphraseId IsNot Nothing Then cypher = CInt(so.Cypher)
        Execute(txn, acc, "INSERT INTO REP_OBJECT (" & ObjectColumns & ") VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", _
            so.Id, so.KinId, so.Description, so.ObjectType, so.ClassName, so.Owner, so.Created, so.Modified, _
            so.ParentId, systemFlag, so.Version, so.PassphraseId, cypher, so.Salt, so.IV, _
            CInt(so.Method), CInt(so.Compression), so.SizeCompressed, so.SizeUncompressed, so.Data)
        For Each a As String() In so.Attributes
            Execute(txn, acc, "INSERT INTO REP_ATTRIBUTE (OBJ_ID, KEY_TERM, VALUE_TERM, KEY_SEARCH, VALUE_SEARCH) VALUES (?, ?, ?, ?, ?)", _
                so.Id, a(0), a(1), a(2), a(3))
        Next
        For Each ref As String In so.References
            Execute(txn, acc, "INSERT INTO REP_REFERENCE (OBJ_ID, REF_ID) VALUES (?, ?)", so.Id, ref)
        Next
    End Sub

    ''' <summary>
    ''' Stores the object under the new description and raises ObjectChanged.
    ''' </summary>
    Public Sub RenameRepositoryObject(ByVal identifier As String, ByVal newDescription As String)
        Dim ro As RepositoryObject = GetObject(identifier)
        ro.Description = newDescription
        Persist(ro)
    End Sub

    ''' <summary>
    ''' Gives the object, and the objects stored with it as its children (a command's result), the
    ''' settings, and stores them again encrypted that way. Their ModifiedDate is kept.
    ''' </summary>
    Public Sub ChangeEncryptionSettings(ByVal ro As RepositoryObject, ByVal es As EncryptionSettings)
        If ro Is Nothing Then Throw New ArgumentNullException("ro")
        Dim col As New RepositoryObjectCollection(ro)
        Dim ids As List(Of String) = withDescendants(New String() {ro.Identifier})
        For i As Integer = 1 To ids.Count - 1
            col.Add(GetObject(ids(i)))
        Next
        For Each o As RepositoryObject In col
            o.EncryptionSettings = es
        Next
        persistObjects(col, False)
    End Sub

#End Region

#Region " Deleting and exporting "

    ''' <summary>
    ''' Deletes each object with its children, unless another object still refers to it or to one of
    ''' its children: those are kept and their handles returned. A folder's link doesn't keep an
    ''' object (the link is left dead); an object encrypted with a passphrase keeps the passphrase.
    ''' </summary>
    Public Function Delete(ByVal hands As RepositoryObjectHandleCollection) As RepositoryObjectHandleCollection
        Dim kept As New RepositoryObjectHandleCollection
        Dim doomed As New List(Of String)
        Dim folderType As String = RepositoryObjectTypeDescriptionFactory.TypeDescription(GetType(RepositoryFolder))

        Dim acc As DataAccessFactory = _ds.AccessFactory()
        Dim txn As IDbTransaction = acc.BeginNewTransaction()
        Try
            Dim trees As New Dictionary(Of RepositoryObjectHandle, List(Of String))
            For Each hand As RepositoryObjectHandle In hands
                trees(hand) = withDescendants(txn, acc, New String() {hand.Identifier})
            Next
            ' Keeping one object keeps what its children refer to, so look again until nothing
            ' more is kept.
            Dim again As Boolean = True
            While again
                again = False
                doomed.Clear()
                For Each tree As KeyValuePair(Of RepositoryObjectHandle, List(Of String)) In trees
                    If kept.IndexOf(tree.Key) < 0 Then doomed.AddRange(tree.Value)
                Next
                For Each tree As KeyValuePair(Of RepositoryObjectHandle, List(Of String)) In trees
                    If kept.IndexOf(tree.Key) >= 0 Then Continue For
                    Dim referrers As DataTable = QueryByIds(txn, acc, _
                        "SELECT r.OBJ_ID FROM REP_REFERENCE r JOIN REP_OBJECT o ON o.OBJ_ID = r.OBJ_ID " & _
                        "WHERE (o.OBJ_TYPE IS NULL OR o.OBJ_TYPE <> ? OR o.PASSPHRASE_ID = r.REF_ID) AND r.REF_ID IN " & IdsMarker, tree.Value, folderType)
                    For Each row As DataRow In referrers.Rows
                        If Not doomed.Contains(Text(row(0))) Then
                            kept.Add(tree.Key)
                            again = True
                            Exit For
                        End If
                    Next
                Next
            End While

            ExecuteByIds(txn, acc, "DELETE FROM REP_ATTRIBUTE WHERE OBJ_ID IN " & IdsMarker, doomed)
            ExecuteByIds(txn, acc, "DELETE FROM REP_REFERENCE WHERE OBJ_ID IN " & IdsMarker, doomed)
            ExecuteByIds(txn, acc, "DELETE FROM REP_REFERENCE WHERE REF_ID IN " & IdsMarker, doomed)
            ExecuteByIds(txn, acc, "DELETE FROM REP_OBJECT WHERE OBJ_ID IN " & IdsMarker, doomed)
            DataAccessFactory.CommitAndClose(txn)
        Catch ex As Exception
            DataAccessFactory.TryRollbackAndClose(txn)
            Throw
        End Try

        uncache(doomed)
        For Each hand As RepositoryObjectHandle In hands
            If kept.IndexOf(hand) < 0 Then raiseObjectChanged(hand)
        Next
        Return kept
    End Function

    ''' <summary>
    ''' Copies the objects into the destination with everything they need there: what they refer
    ''' to (folder items, data, passphrases), transitively, and their children. Rows are copied as
    ''' stored, still encrypted, and replace objects of the same id. All or nothing.
    ''' </summary>
    Public Sub Export(ByVal hands As RepositoryObjectHandleCollection, ByVal destination As Repository)
        Dim rows As New List(Of StoredObject)
        Dim acc As DataAccessFactory = _ds.AccessFactory()
        Dim txn As IDbTransaction = acc.BeginNewTransaction()
        Try
            Dim ids As New List(Of String)
            Dim frontier As New List(Of String)(hands.GetIdentifiers())
            While frontier.Count > 0
                ids.AddRange(frontier)
                Dim found As New List(Of String)
                found.AddRange(column(QueryByIds(txn, acc, "SELECT REF_ID FROM REP_REFERENCE WHERE OBJ_ID IN " & IdsMarker, frontier)))
                found.AddRange(column(QueryByIds(txn, acc, "SELECT OBJ_ID FROM REP_OBJECT WHERE PARENT_ID IN " & IdsMarker, frontier)))
                frontier = New List(Of String)
                For Each id As String In found
                    If Not ids.Contains(id) AndAlso Not frontier.Contains(id) Then frontier.Add(id)
                Next
            End While

            For Each row As DataRow In QueryByIds(txn, acc, SelectStoredObjects & " WHERE o.OBJ_ID IN " & IdsMarker, ids).Rows
                Dim so As StoredObject = StoredObject.FromRow(row)
                so.Attributes = New List(Of String())
                For Each a As DataRow In Query(txn, acc, "SELECT KEY_TERM, VALUE_TERM, KEY_SEARCH, VALUE_SEARCH FROM REP_ATTRIBUTE WHERE OBJ_ID = ?", so.Id).Rows
                    so.Attributes.Add(New String() {Text(a(0)), Text(a(1)), Text(a(2)), Text(a(3))})
                Next
                so.References = column(Query(txn, acc, "SELECT REF_ID FROM REP_REFERENCE WHERE OBJ_ID = ?", so.Id))
                rows.Add(so)
            Next
            DataAccessFactory.CommitAndClose(txn)
        Catch ex As Exception
            DataAccessFactory.TryRollbackAndClose(txn)
            Throw
        End Try

        destination.VerifyStructure()
        Dim destAcc As DataAccessFactory = destination.DataSource.AccessFactory()
        Dim destTxn As IDbTransaction = destAcc.BeginNewTransaction()
        Try
            For Each so As StoredObject In rows
                writeStoredObject(destTxn, destAcc, so)
            Next
            DataAccessFactory.CommitAndClose(destTxn)
        Catch ex As Exception
            DataAccessFactory.TryRollbackAndClose(destTxn)
            Throw
        End Try

        Dim copied As New List(Of String)
        For Each so As StoredObject In rows
            copied.Add(so.Id)
        Next
        destination.uncache(copied)
        For Each so As StoredObject In rows
            destination.raiseObjectChanged(so.Handle)
        Next
    End Sub

#End Region

#Region " Folders and generators "

    ''' <summary>
    ''' The objects these refer to (not their children), one step: callers recurse.
    ''' </summary>
    Public Function CreateFolderForReferedObjects(ByVal hands As RepositoryObjectHandleCollection) As RepositoryFolder
        Return folderByIds("Referenced objects", _
            "SELECT o.OBJ_ID, o.KIN_ID, o.DESCRIPTION FROM REP_REFERENCE r JOIN REP_OBJECT o ON o.OBJ_ID = r.REF_ID WHERE r.OBJ_ID IN " & IdsMarker, hands)
    End Function

    ''' <summary>
    ''' The objects that refer to these, other than these themselves and the untyped rows stored
    ''' under a typed parent (a result's data), which can't be opened and list blank.
    ''' </summary>
    Public Function CreateFolderForReferingObjects(ByVal hands As RepositoryObjectHandleCollection) As RepositoryFolder
        Dim rf As RepositoryFolder = folderByIds("Referring objects", _
            "SELECT o.OBJ_ID, o.KIN_ID, o.DESCRIPTION FROM REP_REFERENCE r JOIN REP_OBJECT o ON o.OBJ_ID = r.OBJ_ID WHERE o.OBJ_TYPE IS NOT NULL AND r.REF_ID IN " & IdsMarker, hands)
        For Each hand As RepositoryObjectHandle In hands
            If rf.Items.IndexOf(hand) >= 0 Then rf.Items.Remove(hand)
        Next
        Return rf
    End Function

    ''' <summary>
    ''' Every object of a type, by the description RepositoryObjectTypeDescriptionFactory gives it.
    ''' </summary>
    Public Function GetObjectsByType(ByVal typeDescription As String) As RepositoryFolder
        Return folder(typeDescription, Query("SELECT OBJ_ID, KIN_ID, DESCRIPTION FROM REP_OBJECT WHERE OBJ_TYPE = ? ORDER BY DESCRIPTION", typeDescription))
    End Function

    ''' <summary>
    ''' The top-level objects encrypted with the passphrase (not the passphrase itself), or with
    ''' Nothing the top-level objects that are not encrypted.
    ''' </summary>
    Public Function GetParentObjectsWithPassword(ByVal passphrase As RepositoryObjectHandle) As RepositoryFolder
        If passphrase Is Nothing Then
            Return folder("Not encrypted", Query("SELECT OBJ_ID, KIN_ID, DESCRIPTION FROM REP_OBJECT " & _
                "WHERE PASSPHRASE_ID IS NULL AND PARENT_ID IS NULL AND SYSTEM_FLAG = 0 AND OBJ_TYPE IS NOT NULL"))
        End If
        Return folder("Encrypted by " & passphrase.Description, Query("SELECT OBJ_ID, KIN_ID, DESCRIPTION FROM REP_OBJECT " & _
            "WHERE PASSPHRASE_ID = ? AND PARENT_ID IS NULL AND OBJ_ID <> ?", passphrase.Identifier, passphrase.Identifier))
    End Function

    ''' <summary>
    ''' The objects a user works with: top-level, typed, not system objects. Most recent first.
    ''' </summary>
    Private Const SelectListedObjects As String = "SELECT OBJ_ID, KIN_ID, DESCRIPTION FROM REP_OBJECT " & _
        "WHERE PARENT_ID IS NULL AND SYSTEM_FLAG = 0 AND OBJ_TYPE IS NOT NULL ORDER BY MODIFIED DESC"

    ''' <summary>
    ''' The search string is a list of conditions an object must all meet (see searchMatches).
    ''' </summary>
    Public Function CreateFolderForSearch(ByVal searchString As String) As RepositoryFolder
        Dim matches As ICollection(Of String) = searchMatches(searchString)
        Dim rf As New RepositoryFolder("Search: " & searchString, Me)
        For Each row As DataRow In Query(SelectListedObjects).Rows
            If matches Is Nothing OrElse matches.Contains(Text(row(0))) Then rf.Items.Add(handle(row))
        Next
        Return rf
    End Function

    Private Const RecentChangesCount As Integer = 50

    Public Function RecentChangesGenerator() As IRepositoryFolderGenerator
        Return New RecentChangesFolderGenerator(Me)
    End Function

    ''' <summary>
    ''' The most recently modified objects, newest first.
    ''' </summary>
    Private Class RecentChangesFolderGenerator
        Implements IRepositoryFolderGenerator

        Private ReadOnly _rep As Repository

        Public Sub New(ByVal rep As Repository)
            _rep = rep
        End Sub

        Public Function Generate() As RepositoryFolder Implements IRepositoryFolderGenerator.Generate
            Dim rf As New RepositoryFolder("Recent Analysis", _rep)
            rf.Identifier = "RecentChanges" 'the same every time, so the columns chosen for it are kept
            For Each row As DataRow In _rep.Query(SelectListedObjects).Rows
                If rf.Items.Count >= RecentChangesCount Then Exit For
                rf.Items.Add(handle(row))
            Next
            Return rf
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

        Public ReadOnly Property DefaultSort() As RepositoryFolderDisplayColumnSortOrderCollection Implements IRepositoryFolderGenerator.DefaultSort
            Get
                Return New RepositoryFolderDisplayColumnSortOrderCollection( _
                    New RepositoryFolderDisplayColumnSortOrder(SearchTermFactory.KnownKeyTerms.Modified.ToString, False))
            End Get
        End Property
    End Class

    Private Function folderByIds(ByVal desc As String, ByVal sql As String, ByVal hands As RepositoryObjectHandleCollection) As RepositoryFolder
        Dim acc As DataAccessFactory = _ds.AccessFactory()
        Dim txn As IDbTransaction = acc.BeginNewTransaction()
        Try
            Dim rf As RepositoryFolder = folder(desc, QueryByIds(txn, acc, sql, hands.GetIdentifiers()))
            DataAccessFactory.CommitAndClose(txn)
            Return rf
        Catch ex As Exception
            DataAccessFactory.TryRollbackAndClose(txn)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' A folder of the rows (id, kin id, description), each object once.
    ''' </summary>
    Private Function folder(ByVal desc As String, ByVal dt As DataTable) As RepositoryFolder
        Dim rf As New RepositoryFolder(desc, Me)
        For Each row As DataRow In dt.Rows
            Dim hand As RepositoryObjectHandle = handle(row)
            If rf.Items.IndexOf(hand) < 0 Then rf.Items.Add(hand)
        Next
        Return rf
    End Function

    Private Shared Function handle(ByVal row As DataRow) As RepositoryObjectHandle
        Return New RepositoryObjectHandle(Text(row(0)), Text(row(1)), Text(row(2)))
    End Function

#End Region

#Region " Search "

    Private Shared ReadOnly _searchToken As New Regex("""(?<q>[^""]*)""|(?<op>>=|<=|<>|!=|=|~|>|<)|(?<w>[^\s""=~<>!]+)")

    ''' <summary>
    ''' The ids of the objects that meet every condition of the search string, or Nothing when it
    ''' has none. Conditions:
    ''' Key op Value, where Key is a search key (Description, Created, Modified Month, Type, Rows...,
    ''' with "_" for a space) and op one of = (equal, ignoring case), ~ (contains), &lt; &lt;= &gt; &gt;=
    ''' and &lt;&gt; (numbers when both sides are numbers). Created and Modified compare dates, a date
    ''' with no time meaning the whole day. today, yesterday, last hour, this/last week and
    ''' this/last month select by Modified; me selects the current user's objects. Any other word
    ''' or "quoted text" must be contained in one of the object's values.
    ''' </summary>
    Private Function searchMatches(ByVal searchString As String) As ICollection(Of String)
        Dim tokens As New List(Of Match)
        If searchString IsNot Nothing Then
            For Each m As Match In _searchToken.Matches(searchString)
                tokens.Add(m)
            Next
        End If
        Dim result As HashSet(Of String) = Nothing
        Dim i As Integer = 0
        While i < tokens.Count
            Dim ids As ICollection(Of String)
            Dim word As String = tokens(i).Groups("w").Value.ToLower
            Dim pair As String = Nothing
            If i + 1 < tokens.Count Then pair = word & " " & tokens(i + 1).Groups("w").Value.ToLower
            If i + 2 < tokens.Count AndAlso Not tokens(i).Groups("op").Success AndAlso tokens(i + 1).Groups("op").Success _
                AndAlso Not tokens(i + 2).Groups("op").Success Then
                ids = keyMatches(operand(tokens(i)).Replace("_", " "), tokens(i + 1).Value, operand(tokens(i + 2)))
                i += 3
            ElseIf tokens(i).Groups("op").Success Then
                i += 1
                Continue While
            ElseIf modifiedWindow(pair) IsNot Nothing Then
                ids = modifiedMatches(modifiedWindow(pair))
                i += 2
            ElseIf modifiedWindow(word) IsNot Nothing Then
                ids = modifiedMatches(modifiedWindow(word))
                i += 1
            ElseIf word = "me" Then
                ids = column(Query("SELECT OBJ_ID FROM REP_OBJECT WHERE OWNER_NAME = ?", RepositoryObject.GetCurrentUsername()))
                i += 1
            Else
                Dim pattern As String = "%" & RepositorySearchAttribute.SearchTerm(operand(tokens(i))) & "%"
                ids = column(Query("SELECT OBJ_ID FROM REP_ATTRIBUTE WHERE VALUE_SEARCH LIKE ? OR UPPER(VALUE_TERM) LIKE ?", pattern, pattern))
                i += 1
            End If
            If result Is Nothing Then
                result = New HashSet(Of String)(ids)
            Else
                result.IntersectWith(ids)
            End If
        End While
        Return result
    End Function

    Private Shared Function operand(ByVal m As Match) As String
        If m.Groups("q").Success Then Return m.Groups("q").Value
        Return m.Groups("w").Value
    End Function

    ''' <summary>
    ''' The [from, to) range of a named period, or Nothing when the name is not one.
    ''' </summary>
    Private Shared Function modifiedWindow(ByVal name As String) As DateTime()
        Dim today As DateTime = DateTime.Today
        Dim weekStart As DateTime = today.AddDays(-((7 + today.DayOfWeek - Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek) Mod 7))
        Dim monthStart As New DateTime(today.Year, today.Month, 1)
        Select Case name
            Case "today"
                Return New DateTime() {today, DateTime.MaxValue}
            Case "yesterday"
                Return New DateTime() {today.AddDays(-1), today}
            Case "last hour"
                Return New DateTime() {Now.AddHours(-1), DateTime.MaxValue}
            Case "this week"
                Return New DateTime() {weekStart, DateTime.MaxValue}
            Case "last week"
                Return New DateTime() {weekStart.AddDays(-7), weekStart}
            Case "this month"
                Return New DateTime() {monthStart, DateTime.MaxValue}
            Case "last month"
                Return New DateTime() {monthStart.AddMonths(-1), monthStart}
        End Select
        Return Nothing
    End Function

    Private Function modifiedMatches(ByVal window As DateTime()) As ICollection(Of String)
        Return dateMatches("MODIFIED", window(0), window(1))
    End Function

    Private Function dateMatches(ByVal dateColumn As String, ByVal fromDate As DateTime, ByVal toDate As DateTime) As ICollection(Of String)
        If toDate = DateTime.MaxValue Then
            Return column(Query("SELECT OBJ_ID FROM REP_OBJECT WHERE " & dateColumn & " >= ?", fromDate))
        End If
        Return column(Query("SELECT OBJ_ID FROM REP_OBJECT WHERE " & dateColumn & " >= ? AND " & dateColumn & " < ?", fromDate, toDate))
    End Function

    Private Function keyMatches(ByVal key As String, ByVal op As String, ByVal value As String) As ICollection(Of String)
        Dim keySearch As String = RepositorySearchAttribute.SearchTerm(key)
        Dim valueSearch As String = RepositorySearchAttribute.SearchTerm(value)
        Dim d As DateTime
        If SearchTermFactory.IsKnownDateKeyTerm(key.Trim) AndAlso DateTime.TryParse(value, d) Then
            ' A date alone is the whole day; a time is that second.
            Dim span As TimeSpan = TimeSpan.FromSeconds(1)
            If d.TimeOfDay = TimeSpan.Zero Then span = TimeSpan.FromDays(1)
            Dim col As String = "MODIFIED"
            If keySearch = RepositorySearchAttribute.SearchTerm(SearchTermFactory.KeyTerm(SearchTermFactory.KnownKeyTerms.Created)) Then col = "CREATED"
            Select Case op
                Case "=", "~"
                    Return dateMatches(col, d, d.Add(span))
                Case ">="
                    Return dateMatches(col, d, DateTime.MaxValue)
                Case ">"
                    Return dateMatches(col, d.Add(span), DateTime.MaxValue)
                Case "<="
                    Return dateMatches(col, DateTime.MinValue, d.Add(span))
                Case "<"
                    Return dateMatches(col, DateTime.MinValue, d)
            End Select
        End If
        Select Case op
            Case "="
                Return column(Query("SELECT OBJ_ID FROM REP_ATTRIBUTE WHERE KEY_SEARCH = ? AND VALUE_SEARCH = ?", keySearch, valueSearch))
            Case "~"
                Dim pattern As String = "%" & valueSearch & "%"
                Return column(Query("SELECT OBJ_ID FROM REP_ATTRIBUTE WHERE KEY_SEARCH = ? AND (VALUE_SEARCH LIKE ? OR UPPER(VALUE_TERM) LIKE ?)", keySearch, pattern, pattern))
        End Select
        ' Comparisons: numbers when both sides are numbers, otherwise text ignoring case.
        Dim ids As New List(Of String)
        For Each row As DataRow In Query("SELECT OBJ_ID, VALUE_TERM FROM REP_ATTRIBUTE WHERE KEY_SEARCH = ?", keySearch).Rows
            Dim stored As String = Text(row(1))
            If stored Is Nothing Then Continue For
            Dim a, b As Double
            Dim c As Integer
            If Double.TryParse(stored, a) AndAlso Double.TryParse(value, b) Then
                c = a.CompareTo(b)
            Else
                c = String.Compare(stored, value, StringComparison.CurrentCultureIgnoreCase)
            End If
            Dim ok As Boolean
            Select Case op
                Case ">" : ok = c > 0
                Case ">=" : ok = c >= 0
                Case "<" : ok = c < 0
                Case "<=" : ok = c <= 0
                Case Else : ok = c <> 0
            End Select
            If ok Then ids.Add(Text(row(0)))
        Next
        Return ids
    End Function

#End Region

#Region " Attributes, encryption and size without reading the object "

    ''' <summary>
    ''' The object's search attributes: column 0 the key, column 1 the value.
    ''' </summary>
    Public Function GetObjectAttributes(ByVal identifier As String) As DataTable
        Dim dt As DataTable = Query("SELECT KEY_TERM, VALUE_TERM FROM REP_ATTRIBUTE WHERE OBJ_ID = ? ORDER BY KEY_SEARCH", identifier)
        dt.Columns(0).ColumnName = "Key"
        dt.Columns(1).ColumnName = "Value"
        Return dt
    End Function

    Public Function GetDataObjectAttributesSet(ByVal hands As RepositoryObjectHandleCollection) As RepositoryObjectAttributesSet
        Dim s As New RepositoryObjectAttributesSet
        Dim acc As DataAccessFactory = _ds.AccessFactory()
        Dim txn As IDbTransaction = acc.BeginNewTransaction()
        Try
            For Each row As DataRow In QueryByIds(txn, acc, "SELECT OBJ_ID, KEY_SEARCH, VALUE_TERM FROM REP_ATTRIBUTE WHERE OBJ_ID IN " & IdsMarker, hands.GetIdentifiers()).Rows
                s.Add(Text(row(0)), Text(row(1)), Text(row(2)))
            Next
            DataAccessFactory.CommitAndClose(txn)
        Catch ex As Exception
            DataAccessFactory.TryRollbackAndClose(txn)
            Throw
        End Try
        Return s
    End Function

    ''' <summary>
    ''' Search attribute values of several objects, looked up by id and key (as displayed: any
    ''' case, surrounding spaces ignored). The first value stored for a key is given.
    ''' </summary>
    Public Class RepositoryObjectAttributesSet
        Private ReadOnly _values As New Dictionary(Of String, Dictionary(Of String, String))

        Public Sub New()
        End Sub

        Friend Sub Add(ByVal identifier As String, ByVal keySearch As String, ByVal value As String)
            If identifier Is Nothing OrElse keySearch Is Nothing Then Return
            Dim attrs As Dictionary(Of String, String) = Nothing
            If Not _values.TryGetValue(identifier, attrs) Then
                attrs = New Dictionary(Of String, String)
                _values.Add(identifier, attrs)
            End If
            If Not attrs.ContainsKey(keySearch) Then attrs.Add(keySearch, value)
        End Sub

        ''' <summary>
        ''' Nothing when the object or the key is not known.
        ''' </summary>
        Public Function KeyValue(ByVal identifier As String, ByVal key As String) As String
            Dim attrs As Dictionary(Of String, String) = Nothing
            If identifier Is Nothing OrElse key = "" OrElse Not _values.TryGetValue(identifier, attrs) Then Return Nothing
            Dim value As String = Nothing
            attrs.TryGetValue(RepositorySearchAttribute.SearchTerm(key), value)
            Return value
        End Function
    End Class

    ''' <summary>
    ''' As stored, without asking for the passphrase; the handle carries the passphrase's
    ''' description.
    ''' </summary>
    Public Function GetEncryptionSettings(ByVal hand As RepositoryObjectHandle) As EncryptionSettings
        Dim dt As DataTable = Query("SELECT o.PASSPHRASE_ID, o.CYPHER, p.DESCRIPTION FROM REP_OBJECT o " & _
            "LEFT JOIN REP_OBJECT p ON p.OBJ_ID = o.PASSPHRASE_ID WHERE o.OBJ_ID = ?", hand.Identifier)
        If dt.Rows.Count = 0 Then Throw New ArgumentException("There is no object " & hand.Identifier & " in the repository " & Description)
        Dim es As EncryptionSettings
        Dim row As DataRow = dt.Rows(0)
        If Text(row(0)) IsNot Nothing Then
            es = New EncryptionSettings(New RepositoryObjectHandle(Text(row(0)), Text(row(2))), CType(Number(row(1)), CryptoProvider))
        End If
        Return es
    End Function

    ''' <summary>
    ''' The compressed size in bytes of the object and of the objects stored as its children.
    ''' </summary>
    Public Function GetTotalObjectSize(ByVal hand As RepositoryObjectHandle) As Long
        Dim total As Long
        Dim acc As DataAccessFactory = _ds.AccessFactory()
        Dim txn As IDbTransaction = acc.BeginNewTransaction()
        Try
            Dim ids As List(Of String) = withDescendants(txn, acc, New String() {hand.Identifier})
            Dim dt As DataTable = QueryByIds(txn, acc, "SELECT SIZE_COMPRESSED FROM REP_OBJECT WHERE OBJ_ID IN " & IdsMarker, ids)
            If dt.Rows.Count = 0 Then Throw New ArgumentException("There is no object " & hand.Identifier & " in the repository " & Description)
            For Each row As DataRow In dt.Rows
                total += Number(row(0))
            Next
            DataAccessFactory.CommitAndClose(txn)
        Catch ex As Exception
            DataAccessFactory.TryRollbackAndClose(txn)
            Throw
        End Try
        Return total
    End Function

#End Region

#Region " Passphrases "

    Private ReadOnly _passphrases As New PassphraseCache
    ''' <summary>
    ''' Passphrases whose cached password has decrypted their challenge.
    ''' </summary>
    Private ReadOnly _verified As New List(Of String)

    ''' <summary>
    ''' The password of the passphrase, asked for once. The passphrase's challenge is encrypted
    ''' with itself, so decrypting it proves the password; a passphrase not stored yet (being
    ''' created) takes the password as given.
    ''' </summary>
    ''' <exception cref="InvalidPasswordException">The challenge does not decrypt.</exception>
    ''' <exception cref="PasswordChallengeCancelledException">No password was given.</exception>
    Private Function passphrase(ByVal hand As RepositoryObjectHandle) As String
        Dim password As String = _passphrases.Passphrase(hand)
        If password Is Nothing Then
            _passphrases.Forget(hand)
            Throw New PasswordChallengeCancelledException()
        End If
        SyncLock _verified
            If _verified.Contains(hand.Identifier) Then Return password
        End SyncLock

        Dim challenge As StoredObject = readStoredObject(hand.Identifier)
        If challenge IsNot Nothing AndAlso challenge.PassphraseId IsNot Nothing Then
            Try
                deserialize(challenge, password)
            Catch ex As Exception
                TraceLog.Log(TraceLog.TraceDetailLevel.Trace, "Passphrase " & hand.Identifier & " not verified: " & ex.Message)
                _passphrases.Forget(hand)
                Throw New InvalidPasswordException()
            End Try
        End If
        SyncLock _verified
            If Not _verified.Contains(hand.Identifier) Then _verified.Add(hand.Identifier)
        End SyncLock
        Return password
    End Function

    ''' <summary>
    ''' Takes the passphrase's password without asking for it (CreatePasswordForm gives the one of
    ''' the passphrase it creates). A passphrase already stored still checks it on first use.
    ''' </summary>
    Public Sub SetPassword(ByVal passphrase As RepositoryObjectHandle, ByVal password As String)
        _passphrases.Forget(passphrase)
        _passphrases.Remember(passphrase, password)
        SyncLock _verified
            _verified.Remove(passphrase.Identifier)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Passwords keyed by passphrase handle, asked for through Repository.PasswordProvider.
    ''' </summary>
    Private Class PassphraseCache
        Inherits PasswordCache

        Public Function Passphrase(ByVal hand As RepositoryObjectHandle) As String
            If Replay.Repository.PasswordProvider Is Nothing Then
                Throw New InvalidOperationException("A passphrase is needed and there is no password provider")
            End If
            Me.PasswordProvider = Replay.Repository.PasswordProvider
            Return GetPassword(New PassphraseKey(hand))
        End Function

        Public Sub Remember(ByVal hand As RepositoryObjectHandle, ByVal password As String)
            Entries.Add(New DictionaryEntry(New PassphraseKey(hand), password))
        End Sub

        Public Sub Forget(ByVal hand As RepositoryObjectHandle)
            Dim key As New PassphraseKey(hand)
            For i As Integer = Entries.Count - 1 To 0 Step -1
                If key.Equals(CType(Entries(i), DictionaryEntry).Key) Then Entries.RemoveAt(i)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Equal for the same passphrase id; ToString is the prompt PasswordCache shows.
    ''' </summary>
    Private Class PassphraseKey
        Private ReadOnly _hand As RepositoryObjectHandle

        Public Sub New(ByVal hand As RepositoryObjectHandle)
            _hand = hand
        End Sub

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim other As PassphraseKey = TryCast(obj, PassphraseKey)
            Return other IsNot Nothing AndAlso other._hand.Identifier = _hand.Identifier
        End Function

        Public Overrides Function GetHashCode() As Integer
            If _hand.Identifier Is Nothing Then Return 0
            Return _hand.Identifier.GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            Return "the passphrase """ & _hand.Description & """"
        End Function
    End Class

#End Region

#Region " Cache "

    ''' <summary>
    ''' Rows read or written, by id. Past this many bytes of object data the cache starts again.
    ''' </summary>
    Private Const CacheLimitBytes As Long = 64 * 1024 * 1024
    Private ReadOnly _cache As New Dictionary(Of String, StoredObject)
    Private _cachedBytes As Long
    Private _hits As Long
    Private _misses As Long

    ''' <summary>
    ''' The stored row of the object, from the cache or else the database; Nothing when absent.
    ''' </summary>
    Private Function readStoredObject(ByVal identifier As String) As StoredObject
        SyncLock _cache
            Dim so As StoredObject = Nothing
            If _cache.TryGetValue(identifier, so) Then
                _hits += 1
                Return so
            End If
            _misses += 1
        End SyncLock
        Dim dt As DataTable = Query(SelectStoredObjects & " WHERE o.OBJ_ID = ?", identifier)
        If dt.Rows.Count = 0 Then Return Nothing
        Dim found As StoredObject = StoredObject.FromRow(dt.Rows(0))
        cacheStoredObject(found)
        Return found
    End Function

    Private Sub cacheStoredObject(ByVal so As StoredObject)
        SyncLock _cache
            uncache(New String() {so.Id})
            If _cachedBytes + so.Data.Length > CacheLimitBytes Then ClearCache()
            _cache(so.Id) = so
            _cachedBytes += so.Data.Length
        End SyncLock
    End Sub

    Private Sub uncache(ByVal ids As IEnumerable(Of String))
        SyncLock _cache
            For Each id As String In ids
                Dim so As StoredObject = Nothing
                If _cache.TryGetValue(id, so) Then
                    _cachedBytes -= so.Data.Length
                    _cache.Remove(id)
                End If
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Forgets the rows read, so the next reads see what other users changed.
    ''' </summary>
    Public Sub ClearCache()
        SyncLock _cache
            _cache.Clear()
            _cachedBytes = 0
        End SyncLock
    End Sub

    ''' <summary>
    ''' A snapshot of the cache's figures, for a property grid.
    ''' </summary>
    Public Function CacheStatistics() As Object
        SyncLock _cache
            Return New RepositoryCacheStatistics(Description, _cache.Count, _cachedBytes, _hits, _misses, _verified.Count)
        End SyncLock
    End Function

    Public Class RepositoryCacheStatistics
        Private ReadOnly _repository As String
        Private ReadOnly _objects As Integer
        Private ReadOnly _bytes As Long
        Private ReadOnly _hits As Long
        Private ReadOnly _misses As Long
        Private ReadOnly _passphrases As Integer

        Public Sub New(ByVal repository As String, ByVal objects As Integer, ByVal bytes As Long, ByVal hits As Long, ByVal misses As Long, ByVal passphrases As Integer)
            _repository = repository
            _objects = objects
            _bytes = bytes
            _hits = hits
            _misses = misses
            _passphrases = passphrases
        End Sub

        Public ReadOnly Property Repository() As String
            Get
                Return _repository
            End Get
        End Property

        Public ReadOnly Property CachedObjects() As Integer
            Get
                Return _objects
            End Get
        End Property

        Public ReadOnly Property CachedBytes() As Long
            Get
                Return _bytes
            End Get
        End Property

        Public ReadOnly Property Hits() As Long
            Get
                Return _hits
            End Get
        End Property

        Public ReadOnly Property Misses() As Long
            Get
                Return _misses
            End Get
        End Property

        Public ReadOnly Property VerifiedPassphrases() As Integer
            Get
                Return _passphrases
            End Get
        End Property
    End Class

#End Region

#Region " Rows "

    Private Const ObjectColumns As String = "OBJ_ID, KIN_ID, DESCRIPTION, OBJ_TYPE, CLASS_NAME, OWNER_NAME, CREATED, MODIFIED, " & _
        "PARENT_ID, SYSTEM_FLAG, OBJ_VERSION, PASSPHRASE_ID, CYPHER, SALT, IV, SER_METHOD, COMPRESSION, SIZE_COMPRESSED, SIZE_UNCOMPRESSED, OBJ_DATA"

    ''' <summary>
    ''' Object rows with their passphrase's description; a WHERE on o follows.
    ''' </summary>
    Private Const SelectStoredObjects As String = "SELECT o.OBJ_ID, o.KIN_ID, o.DESCRIPTION, o.OBJ_TYPE, o.CLASS_NAME, o.OWNER_NAME, " & _
        "o.CREATED, o.MODIFIED, o.PARENT_ID, o.SYSTEM_FLAG, o.OBJ_VERSION, o.PASSPHRASE_ID, o.CYPHER, o.SALT, o.IV, o.SER_METHOD, " & _
        "o.COMPRESSION, o.SIZE_COMPRESSED, o.SIZE_UNCOMPRESSED, o.OBJ_DATA, p.DESCRIPTION AS PASSPHRASE_DESC " & _
        "FROM REP_OBJECT o LEFT JOIN REP_OBJECT p ON p.OBJ_ID = o.PASSPHRASE_ID"

    ''' <summary>
    ''' One REP_OBJECT row; Attributes (key, value, key search, value search) and References are
    ''' filled when the row is to be written.
    ''' </summary>
    Private Class StoredObject
        Public Id As String
        Public KinId As String
        Public Description As String
        Public ObjectType As String
        Public ClassName As String
        Public Owner As String
        Public Created As DateTime
        Public Modified As DateTime
        Public ParentId As String
        Public System As Boolean
        Public Version As Integer
        Public PassphraseId As String
        Public PassphraseDescription As String
        Public Cypher As CryptoProvider
        Public Salt As String
        Public IV As String
        Public Method As SerializationHelper.SerializationMethod
        Public Compression As CompressionMethod
        Public SizeCompressed As Long
        Public SizeUncompressed As Long
        Public Data As Byte()
        Public Attributes As List(Of String())
        Public References As List(Of String)

        Public ReadOnly Property Handle() As RepositoryObjectHandle
            Get
                Return New RepositoryObjectHandle(Id, KinId, Description)
            End Get
        End Property

        Public ReadOnly Property PassphraseHandle() As RepositoryObjectHandle
            Get
                Return New RepositoryObjectHandle(PassphraseId, PassphraseDescription)
            End Get
        End Property

        ''' <summary>
        ''' From a row of SelectStoredObjects.
        ''' </summary>
        Public Shared Function FromRow(ByVal row As DataRow) As StoredObject
            Dim so As New StoredObject
            so.Id = Text(row("OBJ_ID"))
            so.KinId = Text(row("KIN_ID"))
            so.Description = Text(row("DESCRIPTION"))
            so.ObjectType = Text(row("OBJ_TYPE"))
            so.ClassName = Text(row("CLASS_NAME"))
            so.Owner = Text(row("OWNER_NAME"))
            If Not row.IsNull("CREATED") Then so.Created = CDate(row("CREATED"))
            If Not row.IsNull("MODIFIED") Then so.Modified = CDate(row("MODIFIED"))
            so.ParentId = Text(row("PARENT_ID"))
            so.System = Number(row("SYSTEM_FLAG")) <> 0
            so.Version = CInt(Number(row("OBJ_VERSION")))
            so.PassphraseId = Text(row("PASSPHRASE_ID"))
            so.PassphraseDescription = Text(row("PASSPHRASE_DESC"))
            so.Cypher = CType(Number(row("CYPHER")), CryptoProvider)
            so.Salt = Text(row("SALT"))
            so.IV = Text(row("IV"))
            so.Method = CType(Number(row("SER_METHOD")), SerializationHelper.SerializationMethod)
            so.Compression = CType(Number(row("COMPRESSION")), CompressionMethod)
            so.SizeCompressed = Number(row("SIZE_COMPRESSED"))
            so.SizeUncompressed = Number(row("SIZE_UNCOMPRESSED"))
            If row.IsNull("OBJ_DATA") Then
                so.Data = New Byte() {}
            Else
                so.Data = CType(row("OBJ_DATA"), Byte())
            End If
            Return so
        End Function
    End Class

#End Region

#Region " SQL "

    ''' <summary>
    ''' Stands for "(?, ?, ...)", one marker per id, in QueryByIds and ExecuteByIds; it must come
    ''' after every other "?" of the statement.
    ''' </summary>
    Private Const IdsMarker As String = "{ids}"
    Private Const IdsPerStatement As Integer = 100

    ''' <summary>
    ''' Runs a query in a transaction of its own.
    ''' </summary>
    Private Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Dim acc As DataAccessFactory = _ds.AccessFactory()
        Dim txn As IDbTransaction = acc.BeginNewTransaction()
        Try
            Dim dt As DataTable = Query(txn, acc, sql, values)
            DataAccessFactory.CommitAndClose(txn)
            Return dt
        Catch ex As Exception
            DataAccessFactory.TryRollbackAndClose(txn)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Each "?" of sql takes the next value, as a parameter of the factory's kind (a Byte() as a
    ''' blob, Nothing as NULL).
    ''' </summary>
    Private Shared Function Query(ByVal txn As IDbTransaction, ByVal acc As DataAccessFactory, ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Dim params As IDbDataParameter() = Nothing
        Dim commandText As String = bind(acc, sql, values, params)
        Return acc.ExecuteCommand(txn, commandText, params).Tables(0)
    End Function

    Private Shared Sub Execute(ByVal txn As IDbTransaction, ByVal acc As DataAccessFactory, ByVal sql As String, ByVal ParamArray values() As Object)
        Dim params As IDbDataParameter() = Nothing
        Dim commandText As String = bind(acc, sql, values, params)
        acc.ExecuteNonQueryCommand(txn, commandText, params)
    End Sub

    Private Shared Function bind(ByVal acc As DataAccessFactory, ByVal sql As String, ByVal values() As Object, ByRef params As IDbDataParameter()) As String
        Dim parts() As String = sql.Split("?"c)
        If parts.Length - 1 <> values.Length Then
            Throw New ArgumentException(values.Length & " values for " & (parts.Length - 1) & " parameters in " & sql)
        End If
        Dim sb As New StringBuilder(parts(0))
        ReDim params(values.Length - 1)
        For i As Integer = 0 To values.Length - 1
            Dim pp As DataAccessFactory.ParameterPlaceholder
            Dim bytes As Byte() = TryCast(values(i), Byte())
            If bytes IsNot Nothing Then
                pp = acc.NewParameter()
                acc.SetParam(pp, bytes, bytes.Length)
            Else
                pp = acc.NewParameterValue(values(i))
            End If
            params(i) = pp.DataParameter
            sb.Append(pp.CommandToken)
            sb.Append(parts(i + 1))
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' The query once per hundred ids, the results together; values bind the "?" before the ids.
    ''' </summary>
    Private Shared Function QueryByIds(ByVal txn As IDbTransaction, ByVal acc As DataAccessFactory, ByVal sql As String, ByVal ids As IList(Of String), ByVal ParamArray values() As Object) As DataTable
        Dim result As New DataTable
        For Each chunk As Object() In idChunks(ids, values)
            result.Merge(Query(txn, acc, sql.Replace(IdsMarker, markers(chunk.Length - values.Length)), chunk))
        Next
        Return result
    End Function

    Private Shared Sub ExecuteByIds(ByVal txn As IDbTransaction, ByVal acc As DataAccessFactory, ByVal sql As String, ByVal ids As IList(Of String), ByVal ParamArray values() As Object)
        For Each chunk As Object() In idChunks(ids, values)
            Execute(txn, acc, sql.Replace(IdsMarker, markers(chunk.Length - values.Length)), chunk)
        Next
    End Sub

    Private Shared Function idChunks(ByVal ids As IList(Of String), ByVal values() As Object) As List(Of Object())
        Dim chunks As New List(Of Object())
        For start As Integer = 0 To ids.Count - 1 Step IdsPerStatement
            Dim chunk As New List(Of Object)(values)
            For i As Integer = start To Math.Min(start + IdsPerStatement, ids.Count) - 1
                chunk.Add(ids(i))
            Next
            chunks.Add(chunk.ToArray())
        Next
        Return chunks
    End Function

    Private Shared Function markers(ByVal count As Integer) As String
        Dim marks(count - 1) As String
        For i As Integer = 0 To count - 1
            marks(i) = "?"
        Next
        Return "(" & String.Join(", ", marks) & ")"
    End Function

    ''' <summary>
    ''' The ids and the ids of everything stored below them (children, their children...).
    ''' </summary>
    Private Function withDescendants(ByVal ids As IList(Of String)) As List(Of String)
        Dim acc As DataAccessFactory = _ds.AccessFactory()
        Dim txn As IDbTransaction = acc.BeginNewTransaction()
        Try
            Dim all As List(Of String) = withDescendants(txn, acc, ids)
            DataAccessFactory.CommitAndClose(txn)
            Return all
        Catch ex As Exception
            DataAccessFactory.TryRollbackAndClose(txn)
            Throw
        End Try
    End Function

    Private Shared Function withDescendants(ByVal txn As IDbTransaction, ByVal acc As DataAccessFactory, ByVal ids As IList(Of String)) As List(Of String)
        Dim all As New List(Of String)(ids)
        Dim frontier As New List(Of String)(ids)
        While frontier.Count > 0
            Dim children As List(Of String) = column(QueryByIds(txn, acc, "SELECT OBJ_ID FROM REP_OBJECT WHERE PARENT_ID IN " & IdsMarker, frontier))
            frontier = New List(Of String)
            For Each id As String In children
                If Not all.Contains(id) Then
                    all.Add(id)
                    frontier.Add(id)
                End If
            Next
        End While
        Return all
    End Function

    ''' <summary>
    ''' The first column's values.
    ''' </summary>
    Private Shared Function column(ByVal dt As DataTable) As List(Of String)
        Dim l As New List(Of String)
        For Each row As DataRow In dt.Rows
            l.Add(Text(row(0)))
        Next
        Return l
    End Function

    Private Shared Function Text(ByVal value As Object) As String
        If value Is Nothing OrElse value Is DBNull.Value Then Return Nothing
        Return CStr(value)
    End Function

    Private Shared Function Number(ByVal value As Object) As Long
        If value Is Nothing OrElse value Is DBNull.Value Then Return 0
        Return Convert.ToInt64(value)
    End Function

#End Region

End Class

''' <summary>
''' One live object per type, kept by a repository for as long as it is open.
''' </summary>
Public Class RepositorySingletons
    Private ReadOnly _items As New Dictionary(Of Type, Object)

    ''' <summary>
    ''' Nothing when no object of the type was added.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal t As Type) As Object
        Get
            SyncLock _items
                Dim o As Object = Nothing
                _items.TryGetValue(t, o)
                Return o
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Replaces any object of the same type.
    ''' </summary>
    Public Sub Add(ByVal o As Object)
        SyncLock _items
            _items(o.GetType()) = o
        End SyncLock
    End Sub
End Class
