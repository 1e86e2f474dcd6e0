' Wraps one display column name for a folder view, with shallow cloning and a factory that builds
' one column for each term in SearchTermFactory.AllKnownKeyTerms.
Imports System

Public Class RepositoryFolderDisplayColumn
    Implements ICloneable
    Private _text As String

    Public Sub New()
        ' Nothing
    End Sub

    Public Sub New(ByVal text As String)
        Me.New()
        _text = text
    End Sub

    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Text
    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies the single string reference, which is enough because strings are
        ' immutable.
        Return MemberwiseClone()
    End Function

    Public Shared Function AllDisplayColums() As RepositoryFolderDisplayColumnCollection
        Dim c As New RepositoryFolderDisplayColumnCollection

        For Each s As String In SearchTermFactory.AllKnownKeyTerms
            c.Add(New RepositoryFolderDisplayColumn(s))
        Next

        Return c
    End Function

End Class
