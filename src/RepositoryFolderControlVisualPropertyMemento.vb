''' <summary>
''' Memento holding a folder control's display column settings.
''' </summary>
Public Class RepositoryFolderControlVisualPropertyMemento
	Inherits SetMemento
	Public ColumnSettings As RepositoryFolderDisplayColumnCollection

	Public Sub New()

	End Sub

	Public Sub New(ByVal cols As RepositoryFolderDisplayColumnCollection)
		Me.New()
		' Null or empty input leaves ColumnSettings as Nothing; otherwise DeepClone's result is
		' stored, not cols itself.
		If Not cols Is Nothing AndAlso cols.Count > 0 Then
			Me.ColumnSettings = cols.DeepClone
		End If
	End Sub
End Class 'RepositoryFolderControlVisualPropertyMemento
