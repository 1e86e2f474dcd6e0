' Wraps a DataSet as a repository object and exposes its first table as the result, with the
' object itself as the result's container.
Option Explicit On 
Option Strict On

Public Class AnonimousDataset
    Inherits RepositoryObject
    Implements IRepositoryObjectResult

    Private _ds As DataSet

    Sub New()
        _ds = New DataSet()
        ' Adds an empty table so that Result has a table 0 to return.
        _ds.Tables.Add()
    End Sub

    Sub New(ByVal dt As DataTable)
        _ds = New DataSet()
        _ds.Tables.Add(dt)
    End Sub


    Public Property DataSet() As DataSet
        Get
            Return _ds
        End Get
        Set(ByVal Value As DataSet)
            _ds = Value
        End Set
    End Property

  
    Public ReadOnly Property Result() As DataTable Implements IRepositoryObjectResult.Result
        Get
            ' Reads only table 0, so any DataSet assigned through the DataSet property must hold
            ' at least one table.
            Return _ds.Tables(0)
        End Get
    End Property

    Public ReadOnly Property ResultContainer() As RepositoryObject Implements IRepositoryObjectResult.ResultContainer
        Get
            Return Me
        End Get
    End Property
End Class
