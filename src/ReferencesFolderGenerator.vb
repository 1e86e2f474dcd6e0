''' <summary>
''' Folder generator that asks the repository for a folder of objects referring to the given item
''' handles. The repository and handles are stored at construction, and Generate, which subclasses
''' may override, passes the handles on to the repository. The default sort and default columns
''' describe how the resulting folder is shown.
''' </summary>
Public Class ReferencesFolderGenerator
	Implements IRepositoryFolderGenerator

	Private _rep As Repository
	Protected Items As RepositoryObjectHandleCollection

	Public Sub New(rep As Repository, itemList As RepositoryObjectHandleCollection)
		Me._rep = rep
		Me.Items = itemList
	End Sub

	Public Overridable Function Generate() As RepositoryFolder Implements IRepositoryFolderGenerator.Generate
		' The repository builds the folder; this class only supplies the handle collection.
		Return Me.Repository.CreateFolderForReferingObjects(Me.Items)
	End Function

	Public ReadOnly Property Repository() As Repository Implements IRepositoryFolderGenerator.Repository
		Get
			Return _rep
		End Get
	End Property

	Public ReadOnly Property DefaultSort() As RepositoryFolderDisplayColumnSortOrderCollection Implements IRepositoryFolderGenerator.DefaultSort
		Get
			' Each read builds a new collection, sorted by the description key term.
			Return New RepositoryFolderDisplayColumnSortOrderCollection( _
			 New RepositoryFolderDisplayColumnSortOrder(SearchTermFactory.KnownKeyTerms.Description.ToString()))
		End Get
	End Property

	Public ReadOnly Property DefaultDisplayColumns() As RepositoryFolderDisplayColumnCollection Implements IRepositoryFolderGenerator.DefaultDisplayColumns
		Get
			Return RepositoryFolderDisplayColumnCollection.DefaultDescDateTimeOwnerColumns
		End Get
	End Property
End Class
