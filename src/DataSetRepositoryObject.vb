Imports System.Xml.Serialization

''' <summary>
''' A repositoryobject that also acts as an IRepositoryObjectResult
''' </summary>
Public Class DataSetRepositoryObject : Inherits RepositoryObject
    Implements IRepositoryObjectResult

#Region "Constructors"
    ''' <summary>
    ''' Default constructor
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Data Set Repository Object Constructor
    ''' </summary>
    Public Sub New(ByVal ds As DataSet, ByVal parent As RepositoryObject)
        MyBase.New()
        ' Stored through SerializedDataSet; both names share one field.
        DataSet = ds
        If parent IsNot Nothing Then
            ' Parent link and encryption settings are copied only when a parent is given.
            Me.ParentIdentifier = parent.Identifier
            EncryptionSettings = parent.EncryptionSettings
        End If
    End Sub

    ''' <summary>
    ''' Data Set Repository Object Constructor
    ''' </summary>
    Public Sub New(ByVal ds As DataSet, ByVal kinHandle As RepositoryObjectHandle, ByVal parent As RepositoryObject)
        Me.New(ds, parent)
        If kinHandle IsNot Nothing Then
            ' The kin identifier is taken only when a handle is given.
            Me.KinIdentifier = kinHandle.KinIdentifier
        End If
    End Sub
#End Region

#Region "Essential Properties"

    ''' <summary>
    ''' Dataset member, not for serialization
    ''' </summary>
    Private _serializedDataSet As DataSet = Nothing
    ''' <summary>
    ''' Dataset get and set
    ''' </summary>
    <XmlIgnore()>
    Public Overridable Property DataSet() As DataSet
        Get
            ' DataSet is XmlIgnore, so XML serialization carries this same object under the
            ' SerializedDataSet name.
            Return SerializedDataSet
        End Get
        Set(ByVal Value As DataSet)
            ' Reference comparison only; an equal but distinct data set still replaces it.
            If Not SerializedDataSet Is Value Then
                SerializedDataSet = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' DataSet serialize property
    ''' </summary>
    Public Property SerializedDataSet As DataSet
        Get
            Return _serializedDataSet
        End Get
        Set(ByVal value As DataSet)
            _serializedDataSet = value
        End Set
    End Property
#End Region

#Region "IRepositoryObject implement"

    ''' <summary>
    ''' Get result
    ''' </summary>
    <XmlIgnore()> _
    Public ReadOnly Property Result() As DataTable Implements IRepositoryObjectResult.Result
        Get
            ' Only the first table is the result. This throws if there is no data set or it has no
            ' tables.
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
            ' The object is its own result container.
            Return Me
        End Get
    End Property


    ''' <summary>
    ''' Return a list of search terms.
    ''' </summary>
    Public Overrides Function AddSearchTerms(ByVal al As List(Of RepositorySearchAttribute)) As List(Of RepositorySearchAttribute)
        ' The passed list is ignored and no search terms are added.
        Return New List(Of RepositorySearchAttribute)
    End Function
#End Region

End Class
