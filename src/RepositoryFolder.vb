''' <summary>
''' Holds a folder's contents as a collection of repository object handles and supports merging,
''' listing references and re-executing into a copy. Merge adds a clone of each incoming handle that
''' Items.IndexOf does not find, and returns the original handles it added so the caller can see
''' what changed. CloneAndExecute clones the folder with an empty item list, names the copy from
''' context.DescriptionMappings, and registers it with the context. It then maps each child handle
''' through the context and persists the copy. A failing child is logged and left out, and any other
''' failure is logged and Nothing is returned.
''' </summary>
Public Class RepositoryFolder
    Inherits MutableRepositoryObject
    Implements IRepositoryObjectExecutable, IReferencesMap

    Private _objs As New RepositoryObjectHandleCollection

    Public Sub New()
        Description = "New Folder"
    End Sub

    Public Sub New(ByVal hands As RepositoryObjectHandleCollection)
        ' Runs the default constructor first, so the folder is named "New Folder" before the
        ' handles are merged in.
        Me.New()
        Me.Merge(hands)
    End Sub

    ''' <summary>
    ''' Does not chain to the parameterless constructor, so the description is exactly desc.
    ''' </summary>
    Public Sub New(ByVal desc As String)
        Description = desc
    End Sub
    Public Sub New(ByVal desc As String, ByVal rep As Repository)
        Me.New(desc)
        Repository = rep
    End Sub
    Public Property Items() As RepositoryObjectHandleCollection
        Get
            Return _objs
        End Get
        Set(ByVal value As RepositoryObjectHandleCollection)
            _objs = value
        End Set
    End Property

    Public Function Merge(ByVal addFrom As RepositoryFolder) As RepositoryObjectHandleCollection
        Return Merge(addFrom.Items)
    End Function

    Public Function Merge(ByVal addFrom As RepositoryObjectHandleCollection) As RepositoryObjectHandleCollection
        Dim log As New RepositoryObjectHandleCollection

        For Each roh As RepositoryObjectHandle In addFrom
            ' Potentially slow:
            If Items.IndexOf(roh) < 0 Then
                Items.Add(roh.Clone())
                log.Add(roh)
            End If
        Next

        Return log

    End Function

    ' IReferencesMap()

    Public Shadows Function References() As RepositoryObjectHandleCollection Implements IReferencesMap.References
        Return _objs.DeepClone()
    End Function

    Public Function CloneAndExecute(ByVal context As RepositoryObjectExecutionContext) As RepositoryObject Implements IRepositoryObjectExecutable.CloneAndExecute
        '  setup:
        Try
            Dim clone As RepositoryFolder = Me.Clone()
            ' Gives the copy its own empty collection, so it holds only the renamed handles added
            ' below.
            clone.Items = New RepositoryObjectHandleCollection
            clone.Description = context.DescriptionMappings(Me.Identifier)

            context.AddClonedObject(Me, clone)

            ' Clone and rename all items:

            For Each oldroh As RepositoryObjectHandle In Me.Items
                Try
                    Dim newroh As RepositoryObjectHandle = context.CloneAndRenameClonedObjectHandle(oldroh)
                    clone.Items.Add(newroh)

                    Dim desc As String = context.DescriptionMappings(oldroh.Identifier)
                    If desc <> oldroh.Description Then
                        newroh.Description = desc
                    End If

                Catch ex As Exception
                    TraceLog.Log(ex, "Unable to created reference to re-executed object, it may not have executed sucessfully.")
                End Try
            Next

            clone.Persist()

            Return clone

        Catch ex As Exception
            TraceLog.Log(ex)
            Return Nothing
        End Try

    End Function

End Class
