' Typed lists over CollectionBase: SqlAliasCollection holds alias expressions, and
' SqlExpressionCollection holds the expressions that fill statement clauses. The copy constructor
' clones every element, and Clone goes through it, so a cloned collection shares neither the list
' nor its expressions with the source.
Imports System.Collections

Public Class SqlAliasCollection
    Inherits CollectionBase

    <Obsolete("Just for XML serialization")> _
    Public Sub New()
        MyBase.New()
    End Sub

    Public Function Add(ByVal item As SqlAliasExpression) As Integer
        Return List.Add(item)
    End Function

    Public Sub Remove(ByVal item As SqlAliasExpression)
        List.Remove(item)
    End Sub

    Default Public Property Item(ByVal index As Integer) As SqlAliasExpression
        Get
            Return CType(List(index), SqlAliasExpression)
        End Get

        Set(ByVal value As SqlAliasExpression)
            List(index) = value
        End Set
    End Property


End Class

Public Class SqlExpressionCollection
    Inherits CollectionBase


    Public Sub New()

    End Sub

    Public Sub New(ByVal col As SqlExpressionCollection)
        Dim ex As SqlExpression
        ' Element order is kept, and each entry is a clone; a Nothing source collection throws.
        For Each ex In col
            List.Add(ex.Clone)
        Next
    End Sub

    Public Function Add(ByVal item As SqlExpression) As Integer

        ' A Nothing item is skipped and -1 returned in place of an index, so Add never stores a
        ' null entry; the Item setter does not check.
        If Not item Is Nothing Then
            Return List.Add(item)
        End If
        Return -1

    End Function

    Public Sub Remove(ByVal item As SqlExpression)
        List.Remove(item)
    End Sub

    Public Function IndexOf(ByVal exp As SqlExpression) As Integer
        ' Returns -1 when the expression is not in the list.
        Return List.IndexOf(exp)
    End Function


    Default Public Property Item(ByVal index As Integer) As SqlExpression
        Get
            Return CType(List(index), SqlExpression)
        End Get

        Set(ByVal value As SqlExpression)
            List(index) = value
        End Set
    End Property

    Public Function Clone() As SqlExpressionCollection
        Return New SqlExpressionCollection(Me)
    End Function

End Class
