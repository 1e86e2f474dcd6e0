' Holds repository objects for data binding, keeping Nothing and repeats out on Add and raising
' ListChanged after each insert and remove. Through the IBindingList members the list reports that
' it cannot be edited, extended, removed from, sorted or searched, and the sorting, indexing, Find
' and AddNew members throw NotSupportedException.
Imports System.ComponentModel

Public Class RepositoryObjectCollection
    Inherits CollectionBase
    Implements IBindingList

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Convenience constructors; each goes through Add, so Nothing arguments and repeats are
    ''' dropped and the collection can end up smaller than the argument count.
    ''' </summary>
    Public Sub New(ByVal o As RepositoryObject)
        Me.New()
        Me.Add(o)
    End Sub
    Public Sub New(ByVal o As RepositoryObject, ByVal o2 As RepositoryObject)
        Me.New()
        Me.Add(o)
        Me.Add(o2)
    End Sub
    Public Sub New(ByVal o As RepositoryObject, ByVal o2 As RepositoryObject, ByVal o3 As RepositoryObject)
        Me.New()
        Me.Add(o)
        Me.Add(o2)
        Me.Add(o3)
    End Sub
    Public Sub New(ByVal o As RepositoryObject, ByVal o2 As RepositoryObject, ByVal o3 As RepositoryObject, ByVal o4 As RepositoryObject)
        Me.New()
        Me.Add(o)
        Me.Add(o2)
        Me.Add(o3)
        Me.Add(o4)
    End Sub
    Public Sub New(ByVal o As RepositoryObject, ByVal o2 As RepositoryObject, ByVal o3 As RepositoryObject, ByVal o4 As RepositoryObject, ByVal o5 As RepositoryObject)
        Me.New()
        Me.Add(o)
        Me.Add(o2)
        Me.Add(o3)
        Me.Add(o4)
        Me.Add(o5)
    End Sub
    ''' <summary>
    ''' Skips Nothing and any value already present, as judged by the list's Contains.
    ''' </summary>
    Public Overloads Sub Add(ByVal value As RepositoryObject)

        If value IsNot Nothing AndAlso Not List.Contains(value) Then
            List.Add(value)
        End If
    End Sub

    ''' <summary>
    ''' Assigning by index does not pass through Add, so its duplicate check does not apply, and no
    ''' ListChanged is raised because only insert and remove completion are handled.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As RepositoryObject
        Get
            Return CType(List.Item(index), RepositoryObject)
        End Get
        Set(ByVal value As RepositoryObject)
            List(index) = value
        End Set
    End Property
    ''' <summary>
    ''' Linear search that returns the first object the handle reports as equal, or Nothing when
    ''' none matches.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal hand As RepositoryObjectHandle) As RepositoryObject
        Get
            For Each ro1 As RepositoryObject In List

                If hand.Equals(ro1) Then Return ro1
            Next
            Return Nothing
        End Get

    End Property

    Public Shadows Sub Remove(ByVal value As Object)
        List.Remove(value)
    End Sub
    Public Function IndexOf(ByVal ro As RepositoryObject) As Integer


        Return List.IndexOf(ro)
    End Function

    ''' <summary>
    ''' ExtendedListChangedEventArgs lets listeners receive the added object itself, not just its
    ''' index.
    ''' </summary>
    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
        MyBase.OnInsertComplete(index, value)

        RaiseEvent ListChanged(Me, New ExtendedListChangedEventArgs(ListChangedType.ItemAdded, index, value))
    End Sub
    ''' <summary>
    ''' The removed object is passed along because it is no longer in the list when the event fires.
    ''' </summary>
    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
        MyBase.OnRemoveComplete(index, value)

        RaiseEvent ListChanged(Me, New ExtendedListChangedEventArgs(ListChangedType.ItemDeleted, index, value))
    End Sub

#Region "Ibinding list"
    Public Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex
        Throw New NotSupportedException
    End Sub

    Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
        Throw New NotSupportedException
    End Function

    ''' <summary>
    ''' The Allow flags only tell binding consumers what to offer; Add and Remove on the class
    ''' itself still work.
    ''' </summary>
    ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
        Get
            Return False
        End Get
    End Property

    ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
        Get
            Return False
        End Get
    End Property

    ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
        Get
            Return False
        End Get
    End Property

    Public Sub ApplySort(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort
        Throw New NotSupportedException
    End Sub

    Public Function Find(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal key As Object) As Integer Implements System.ComponentModel.IBindingList.Find
        Throw New NotSupportedException
    End Function

    ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
        Get
            Return False
        End Get
    End Property


    Public Event ListChanged As System.ComponentModel.ListChangedEventHandler Implements System.ComponentModel.IBindingList.ListChanged

    Public Sub RemoveIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.RemoveIndex
        Throw New NotSupportedException
    End Sub

    Public Sub RemoveSort() Implements System.ComponentModel.IBindingList.RemoveSort
        Throw New NotSupportedException
    End Sub

    ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
        Get
            Throw New NotSupportedException
        End Get
    End Property

    ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
        Get
            Throw New NotSupportedException
        End Get
    End Property

    ''' <summary>
    ''' True because insert and remove both raise ListChanged.
    ''' </summary>
    ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
        Get
            Return True
        End Get
    End Property

    ReadOnly Property SupportsSearching() As Boolean Implements System.ComponentModel.IBindingList.SupportsSearching
        Get
            Return False
        End Get
    End Property

    ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
        Get
            Return False
        End Get
    End Property
#End Region
End Class
