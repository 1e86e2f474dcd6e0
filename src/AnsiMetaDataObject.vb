' Models a dotted database name split into five nested parts (cluster, catalog, schema, object and
' column), with an owner and a column data type carried alongside. The Level enum orders those
' parts from outermost to innermost. Name, ObjectType, Item, Truncate, LeftTruncate, Merge,
' Normalise and IsSubObject all walk the parts in that order, and the members that test with <> ""
' treat Nothing and the empty string alike as absent. Equality and parent checks compare parts
' case-insensitively through StringHelper, and AnsiMetaDataObjectCollection uses that equality to
' drop duplicates when it is built as unique. The Is* methods sort the DataType text into numeric,
' long, character and date families.
Imports System.Xml.Serialization
Imports System.Collections.Generic
Imports System.Text

''' <summary>
''' A Class representing a piece of meta data
''' This is used to perform "6NF" of the meta data
''' </summary>
<Serializable()>
Public Class AnsiMetaDataObject
  Implements ICloneable

  ''' <summary>
  ''' Leaves every part Nothing. XmlSerializer needs a public parameterless constructor to rebuild
  ''' instances.
  ''' </summary>
  Sub New()
  End Sub

  ''' <summary>
  ''' Copy constructor
  ''' </summary>
  Sub New(ByVal original As AnsiMetaDataObject)
    ' Copies all seven fields, Owner and DataType included. Strings are immutable, so the copy and
    ' the original share nothing that can change underneath either one.
    [Cluster] = original.Cluster
    [Catalog] = original.Catalog
    [Schema] = original.Schema
    [Owner] = original.Owner
    [Object] = original.Object
    [Column] = original.Column
    [DataType] = original.DataType
  End Sub

  ''' <summary>
  ''' Returns the name
  ''' </summary>
  <XmlIgnore()>
  Public ReadOnly Property Name() As String
    Get
      ' The deepest non-empty part wins. For example, Schema "dbo", Object "t1" and Column Nothing
      ' give "t1", because VB's <> "" treats Nothing the same as an empty string.
      If Column <> "" Then Return [Column]
      If [Object] <> "" Then Return [Object]
      If [Schema] <> "" Then Return [Schema]
      If [Catalog] <> "" Then Return [Catalog]
      If [Cluster] <> "" Then Return [Cluster]
      Return "<No Name>"
    End Get
  End Property

  ''' <summary>
  ''' The numbers rise from the outermost container to the column. The &lt;= and &gt;= tests in
  ''' Truncate, LeftTruncate, Merge and IsSubObject depend on this order.
  ''' </summary>
  Enum Level
    Cluster = 0
    Catalog = 1
    Schema = 2
    [Object] = 3
    [Column] = 4
  End Enum

  ''' <summary>
  ''' Returns the next deeper level, so Schema (2) gives Object (3). Column (4) gives 5, which has
  ''' no named member, and Item throws ArgumentException for it.
  ''' </summary>
  Public Shared Function SubLevel(ByVal ansiLevel As Level) As Level
    Return ansiLevel + 1
  End Function

  ''' <summary>
  ''' Does the same arithmetic as the shared overload, but takes a plain Integer, so any number is
  ''' accepted.
  ''' </summary>
  Public Function SubLevel(ByVal ansiLevel As Integer) As Level
    Return ansiLevel + 1
  End Function

  ''' <summary>
  ''' Returns the level of the deepest non-empty part. When every part is empty, no Return runs and
  ''' the function yields the default value 0, which is Level.Cluster.
  ''' </summary>
  <XmlIgnore()>
  Public ReadOnly Property ObjectType() As Level
    Get
      If [Column] <> "" Then Return Level.Column
      If [Object] <> "" Then Return Level.Object
      If [Schema] <> "" Then Return Level.Schema
      If [Catalog] <> "" Then Return Level.Catalog
      If [Cluster] <> "" Then Return Level.Cluster
    End Get
  End Property

  ''' <summary>
  ''' Delegates to IsSubObject, so both names follow the same rules.
  ''' </summary>
  Public Function IsSubObjectOf(ByVal parent As AnsiMetaDataObject) As Boolean
    Return IsSubObject(parent)
  End Function

  ''' <summary>
  ''' Joins the non-empty parts with dots and leaves out Owner and DataType. For example, Catalog
  ''' "db", Object "t" and everything else empty give "db.t".
  ''' </summary>
  Public Overrides Function ToString() As String
    Return ProperStringJoin(New String() {[Cluster], [Catalog], [Schema], [Object], [Column]})
  End Function

  ''' <summary>
  ''' Quotes each part through the dialect, using QuoteColumnIdentifier for the column, and then
  ''' joins them exactly as the plain ToString does. Any part that comes back empty is skipped.
  ''' </summary>
  Public Overloads Function ToString(ByVal lf As SqlDialect) As String
    Return ProperStringJoin(New String() {lf.QuoteIdentifier([Cluster]), lf.QuoteIdentifier([Catalog]), _
                                          lf.QuoteIdentifier([Schema]), lf.QuoteIdentifier([Object]), _
                                          lf.QuoteColumnIdentifier([Column])})
  End Function

  ''' <summary>
  ''' A dot is written only before a kept part that is not the first one kept, so leading or middle
  ''' gaps never produce "..", or a leading or trailing dot.
  ''' </summary>
  Private Function ProperStringJoin(ByVal strings() As String) As String
    Dim sb As New StringBuilder
    Dim firstString As Boolean = True
    For Each str As String In strings
      If str <> "" Then
        If Not firstString Then sb.Append(".")
        firstString = False
        sb.Append(str)
      End If
    Next
    Return sb.ToString
  End Function

  ''' <summary>
  ''' Puts the name in a single canonical form, so later tests that rely on Nothing, such as Is
  ''' Nothing checks, behave the same as the &lt;&gt; "" checks.
  ''' </summary>
  Public Sub Normalise()
    ' Clearing Column also clears DataType, because a data type belongs only to a column.
    If [Column] = "" Then [Column] = Nothing : [DataType] = Nothing
    If [Object] = "" Then [Object] = Nothing
    If [Schema] = "" Then [Schema] = Nothing
    If [Catalog] = "" Then [Catalog] = Nothing
    If [Cluster] = "" Then [Cluster] = Nothing

    ' Walks from the level just above the deepest part outward to Catalog, and at the first gap
    ' clears that level and everything outside it. For example, Cluster "c", Catalog Nothing,
    ' Schema "s" and Object "t" give ObjectType 3. At i=2 the schema is present, at i=1 the
    ' catalog is empty, so LeftTruncate(Catalog) runs and the result is "s.t". Cluster is never
    ' tested, because a gap there leaves nothing further out to remove.
    For i As Integer = ObjectType - 1 To 1 Step -1
      If Me.Item(i) = "" Then
        LeftTruncate(i)
        Exit Sub
      End If
    Next
  End Sub

  ''' <summary>
  ''' MemberwiseClone is shallow, but every field is an immutable string, so the clone can be
  ''' changed independently.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Return MemberwiseClone()
  End Function

  ''' <summary>
  ''' Truncates a copy and leaves this instance untouched.
  ''' </summary>
  Public Function CloneAndTruncate(ByVal truncLevel As Level) As AnsiMetaDataObject
    Dim p As AnsiMetaDataObject = CType(Clone(), AnsiMetaDataObject)
    p.Truncate(truncLevel)
    Return p
  End Function

  ''' <summary>
  ''' Owner is copied by the constructor and by Clone, but Name, ObjectType, ToString, Equals,
  ''' IsSubObject and the truncate and merge methods never read or change it.
  ''' </summary>
  Public [Cluster] As String, [Catalog] As String, [Schema] As String, _
                   [Object] As String, [Owner] As String, [Column] As String
  ''' <summary>
  ''' DataType travels with Column. Normalise, Truncate and LeftTruncate clear it whenever they
  ''' clear the column, and Merge copies it along with the column.
  ''' </summary>
  Public [DataType] As String

  ''' <summary>
  ''' Clears the given level and every deeper one. For example, Truncate(Object) on db.dbo.t.c
  ''' leaves db.dbo, and Truncate(Cluster) empties every part.
  ''' </summary>
  Public Sub Truncate(ByVal truncLevel As Level)
    'Strip off the column name if it is a column, this is when we lookup tables
    If truncLevel <= Level.Column Then [Column] = Nothing : [DataType] = Nothing
    If truncLevel <= Level.Object Then [Object] = Nothing
    If truncLevel <= Level.Schema Then [Schema] = Nothing
    If truncLevel <= Level.Catalog Then [Catalog] = Nothing
    If truncLevel <= Level.Cluster Then [Cluster] = Nothing
  End Sub

  ''' <summary>
  ''' Applies LeftTruncate to a copy and leaves this instance untouched.
  ''' </summary>
  Public Function CloneAndLeftTruncate(ByVal truncLevel As Level) As AnsiMetaDataObject
    Dim p As AnsiMetaDataObject = CType(Clone(), AnsiMetaDataObject)
    p.LeftTruncate(truncLevel)
    Return p
  End Function

  ''' <summary>
  ''' Clears the given level and every outer one, so the deeper parts remain. For example,
  ''' LeftTruncate(Schema) on db.dbo.t.c leaves t.c. The column is cleared only for Level.Column,
  ''' and that call clears every part.
  ''' </summary>
  Public Sub LeftTruncate(ByVal truncLevel As Level)
    If truncLevel = Level.Column Then [Column] = Nothing : [DataType] = Nothing
    If truncLevel >= Level.Object Then [Object] = Nothing
    If truncLevel >= Level.Schema Then [Schema] = Nothing
    If truncLevel >= Level.Catalog Then [Catalog] = Nothing
    If truncLevel >= Level.Cluster Then [Cluster] = Nothing
  End Sub

  ''' <summary>
  ''' Overwrites the given level and every deeper one with copyFrom's values, Nothing included, and
  ''' keeps this instance's outer parts. For example, Merge(x, Object) keeps this cluster, catalog
  ''' and schema but takes x's object, column and DataType.
  ''' </summary>
  Public Sub Merge(ByVal copyFrom As AnsiMetaDataObject, ByVal mergeLevel As Level)
    If mergeLevel <= Level.Column Then [Column] = copyFrom.Column : DataType = copyFrom.DataType
    If mergeLevel <= Level.Object Then [Object] = copyFrom.Object
    If mergeLevel <= Level.Schema Then [Schema] = copyFrom.Schema
    If mergeLevel <= Level.Catalog Then [Catalog] = copyFrom.Catalog
    If mergeLevel <= Level.Cluster Then [Cluster] = copyFrom.Cluster
  End Sub

  ''' <summary>
  ''' Reads or replaces the deepest non-empty part, as chosen by ObjectType. When every part is
  ''' empty, that is the cluster.
  ''' </summary>
  <XmlIgnore()>
  Property Item() As String
    Get
      Return Me.Item(ObjectType)
    End Get
    Set(ByVal Value As String)
      Me.Item(ObjectType) = Value
    End Set
  End Property

  ''' <summary>
  ''' Maps a level onto its field. The getter throws ArgumentException for values outside 0 to 4,
  ''' while the setter ignores such values without error.
  ''' </summary>
  <XmlIgnore()>
  Property Item(ByVal ansiLevel As Level) As String
    Get
      If ansiLevel = Level.Cluster Then Return [Cluster]
      If ansiLevel = Level.Catalog Then Return [Catalog]
      If ansiLevel = Level.Schema Then Return [Schema]
      If ansiLevel = Level.Object Then Return [Object]
      If ansiLevel = Level.Column Then Return [Column]
      Throw New ArgumentException("Unknown ANSI level")
    End Get
    Set(ByVal Value As String)
      If ansiLevel = Level.Cluster Then [Cluster] = Value
      If ansiLevel = Level.Catalog Then [Catalog] = Value
      If ansiLevel = Level.Schema Then [Schema] = Value
      If ansiLevel = Level.Object Then [Object] = Value
      If ansiLevel = Level.Column Then [Column] = Value
    End Set
  End Property

  ''' <summary>
  ''' Compares the five name parts case-insensitively and ignores Owner and DataType. This is an
  ''' overload taking AnsiMetaDataObject, not an override of Object.Equals.
  ''' </summary>
  Public Function Equals(ByVal obj As AnsiMetaDataObject) As Boolean
    If StringHelper.CaseInsensitiveCompare([Cluster], obj.Cluster) <> 0 Then Return False
    If StringHelper.CaseInsensitiveCompare([Catalog], obj.Catalog) <> 0 Then Return False
    If StringHelper.CaseInsensitiveCompare([Schema], obj.Schema) <> 0 Then Return False
    If StringHelper.CaseInsensitiveCompare([Object], obj.Object) <> 0 Then Return False
    If StringHelper.CaseInsensitiveCompare([Column], obj.Column) <> 0 Then Return False
    Return True
  End Function

  ''' <summary>
  ''' Checks whether the current object is a child of the passed object
  ''' </summary>
  Public Function IsSubObject(ByVal parent As AnsiMetaDataObject) As Boolean
    ' The parent must sit at a strictly shallower level. After that, every level from Cluster down
    ' to the parent's own level must match case-insensitively. For example, db.dbo (Schema) is a
    ' parent of db.dbo.t, but db.dbo.t is not a parent of itself. The column is never compared,
    ' because a parent can never be at the Column level.
    If parent.ObjectType >= ObjectType Then Return False
    If parent.ObjectType >= Level.Cluster AndAlso StringHelper.CaseInsensitiveCompare([Cluster], parent.Cluster) <> 0 Then Return False
    If parent.ObjectType >= Level.Catalog AndAlso StringHelper.CaseInsensitiveCompare([Catalog], parent.Catalog) <> 0 Then Return False
    If parent.ObjectType >= Level.Schema AndAlso StringHelper.CaseInsensitiveCompare([Schema], parent.Schema) <> 0 Then Return False
    If parent.ObjectType >= Level.Object AndAlso StringHelper.CaseInsensitiveCompare([Object], parent.Object) <> 0 Then Return False
    Return True
  End Function

  ''' <summary>
  ''' Returns True only when all five name parts are Nothing or empty; Owner and DataType are not
  ''' looked at.
  ''' </summary>
  Public Function IsEmpty() As Boolean
    If [Column] <> "" Then Return False
    If [Object] <> "" Then Return False
    If [Schema] <> "" Then Return False
    If [Catalog] <> "" Then Return False
    If [Cluster] <> "" Then Return False
    Return True
  End Function

  Public Function IsNumeric() As Boolean
    ' Upper-cases the text, deletes every occurrence of IDENTITY and trims the result, so "int
    ' identity" becomes "INT". If DataType is Nothing, ToUpper throws NullReferenceException.
    Dim d As String = DataType.ToUpper.Replace("IDENTITY", Nothing).Trim

    Select Case d
      Case "NUMBER", "NUMERIC", "DECIMAL", "DEC", "INTEGER", "INT", "SMALLINT", "BIGINT", "FLOAT", "DOUBLE", "DOUBLE PRECISION", "REAL", "BIGINT"
        Return True
    End Select

    ' Catches integer variants that are not in the list. "TINYINT" passes the suffix test, and
    ' "UNSIGNED INTEGER" passes the substring test.
    If d.EndsWith("INT") Then Return True
    If d.IndexOf("INTEGER") >= 0 Then Return True
    Return False
  End Function

  Public Function IsLong() As Boolean
    ' Matches exact names only, after upper-casing. "blob" is True, but "BLOB(1000)" is False.
    Dim d As String = DataType.ToUpper
    Select Case d
      Case "LONG", "LONG RAW", "RAW", "BLOB", "CLOB", "NCLOB", _
           "ROWID", "UROWID", "BYTE", "VARBYTE"
        Return True
    End Select

    Return False
  End Function

  Public Function IsChar() As Boolean
    Dim d As String = DataType.ToUpper
    ' The exact list is tried first, then the NATIONAL CHAR prefix, then any CHAR substring.
    ' "VARCHAR(20)" and "NATIONAL CHARACTER VARYING" both return True through the later tests.
    Select Case d
      Case "CHAR", "WCHAR", "VARCHAR", "VARCHAR2", _
           "NCHAR", "NVARCHAR", "NVARCHAR2", _
           "CHARACTER", "CHARACTER VARYING", "NCHAR VARYING"
        Return True
    End Select

    If d.StartsWith("NATIONAL CHAR") Then Return True
    If d.IndexOf("CHAR") >= 0 Then Return True

    Return False
  End Function

  Public Function IsDate() As Boolean
    ' Matches exact names only, after upper-casing, so "TIMESTAMP(6)" returns False.
    Dim d As String = DataType.ToUpper
    Select Case d
      Case "DATE", "DATETIME", "TIMESTAMP", "DATE + TIME"
        Return True
    End Select

    Return False
  End Function

  Public Sub AddSearchTerms(ByVal l As List(Of RepositorySearchAttribute))
    ' Passes each of the five name parts, under its matching KnownKeyTerms key, to
    ' SearchTermFactory.AddTerms together with the caller's list. Owner and DataType are not
    ' passed.
    SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Cluster, [Cluster])
    SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Catalog, [Catalog])
    SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Schema, [Schema])
    SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Object, [Object])
    SearchTermFactory.AddTerms(l, SearchTermFactory.KnownKeyTerms.Column, [Column])
  End Sub
End Class

''' <summary>
''' Holds a collection of ANSI objects
''' </summary>
<Serializable()>
Public Class AnsiMetaDataObjectCollection
  Inherits CollectionBase

  ''' <summary>
  ''' The default collection keeps duplicates.
  ''' </summary>
  Sub New()
    Me.New(False)
  End Sub

  Sub New(ByVal isUnique As Boolean)
    Me.Unique = isUnique
  End Sub

  ''' <summary>
  ''' Unique is checked on each Add. Setting it to True later does not remove duplicates that are
  ''' already stored.
  ''' </summary>
  Public Unique As Boolean

  ''' <summary>
  ''' When Unique is set, scans every stored item with the case-insensitive Equals and, on a match,
  ''' returns the existing index instead of adding. Otherwise it appends and returns the new index.
  ''' The scan makes each unique Add cost time proportional to the collection size.
  ''' </summary>
  Overridable Overloads Function Add(ByVal item As AnsiMetaDataObject) As Integer
    If Unique Then
      For i As Integer = 0 To List.Count - 1
        If Me(i).Equals(item) Then Return i
      Next
    End If
    Return List.Add(item)
  End Function

  ''' <summary>
  ''' Routes every element through Add, so unique filtering applies. An element that is not an
  ''' AnsiMetaDataObject raises InvalidCastException.
  ''' </summary>
  Public Sub AddRange(ByVal col As ICollection)
    For Each d As AnsiMetaDataObject In col
      Add(d)
    Next
  End Sub

  <Obsolete("Beware the meta data cache!")> _
  Public Overloads Sub Remove(ByVal item As AnsiMetaDataObject)
    ' Removal goes through Object.Equals, which this class does not override, so only the very
    ' same instance is removed, not a case-insensitive equal.
    List.Remove(item)
  End Sub

  Default Public Property Item(ByVal index As Integer) As AnsiMetaDataObject
    Get
      Return CType(List(index), AnsiMetaDataObject)
    End Get
    Set(ByVal Value As AnsiMetaDataObject)
      List(index) = Value
    End Set
  End Property

  ''' <summary>
  ''' Builds a new collection with Unique left False, whatever this collection's flag is, and adds
  ''' the same element instances rather than copies. A change made to an element shows through both
  ''' collections.
  ''' </summary>
  Overridable Shadows Function Clone() As AnsiMetaDataObjectCollection
    Dim a As New AnsiMetaDataObjectCollection
    For Each o As AnsiMetaDataObject In InnerList
      a.Add(o)
    Next
    Return a
  End Function
End Class
