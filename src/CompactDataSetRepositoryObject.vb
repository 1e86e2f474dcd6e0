Imports System.Xml.Serialization

''' <summary>
''' A repositoryobject that also acts as an IRepositoryObjectResult
''' </summary>
Public Class CompactDataSetRepositoryObject : Inherits RepositoryObject
    Implements IRepositoryObjectResult

#Region "Constructors"

    ''' <summary>
    ''' Default constructor (only a serialization constructor, don't use)
    ''' </summary>
    <Obsolete("Serialization only")> _
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Data Set Repository Object Constructor
    ''' </summary>
    Public Sub New(ByVal ds As DataSet, ByVal parent As RepositoryObject)
        MyBase.New()
        ' Stored in _ds. No property in this class exposes it to XML serialization, unlike
        ' DataSetRepositoryObject.
        DataSet = ds
        If parent IsNot Nothing Then
            ' Copied only when a parent is given.
            Me.ParentIdentifier = parent.Identifier
            EncryptionSettings = parent.EncryptionSettings
        End If
    End Sub

    ''' <summary>
    ''' Data Set Repository Object Constructor
    ''' </summary>
    Public Sub New(ByVal ds As DataSet, _
                   ByVal kinHandle As RepositoryObjectHandle, _
                   ByVal parent As RepositoryObject)
        Me.New(ds, parent)
        If kinHandle IsNot Nothing Then
            ' Taken only when a handle is given.
            Me.KinIdentifier = kinHandle.KinIdentifier
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The dataset held by this RepositoryObject.
    ''' </summary>
    Private _ds As DataSet

#Region "Essential Properties"
    <XmlIgnore()> _
    Public Property DataSet() As DataSet
        Get
            Return _ds
        End Get
        Set(value As DataSet)
            ' Reference comparison only.
            If Not _ds Is value Then
                _ds = value
            End If
        End Set
    End Property

#End Region

#Region "IRepositoryObject implement"

    ''' <summary>
    ''' Get result table
    ''' </summary>
    <XmlIgnore()> _
    Public ReadOnly Property Result() As DataTable Implements IRepositoryObjectResult.Result
        Get
            ' First table only. This throws if there is no data set or it has no tables.
            Return DataSet.Tables(0)
        End Get
    End Property

    ''' <summary>
    ''' What repository object holds this Dataset 
    ''' Needed to satify IRepositoryObjectResult interface
    ''' </summary>
    <XmlIgnore()> _
    Public ReadOnly Property ResultContainer As RepositoryObject Implements IRepositoryObjectResult.ResultContainer
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Return a list of further search terms. Overrides base class
    ''' </summary>
    Public Overrides Function AddSearchTerms(ByVal al As List(Of RepositorySearchAttribute)) As List(Of RepositorySearchAttribute)
        ' The passed list is ignored and an empty one is returned.
        Return New List(Of RepositorySearchAttribute)
        'Nothing interesting in Data
    End Function
#End Region

End Class
