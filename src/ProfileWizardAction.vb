''' <summary>
''' Base for profile-wizard steps: Execute runs a step and returns its repository object while
''' appending RTF to a context shared across steps. Steps sort by Description text, and a Nothing
''' argument compares as equal. ColumnTitle writes a bold column heading only the first time that
''' column is seen in the context.
''' </summary>
Public MustInherit Class ProfileWizardAction
    Implements IComparable
    Public MustOverride Function Execute(ByVal args As ProfileWizardActionExecutionContext) As RepositoryObject
    Public MustOverride ReadOnly Property Description() As String
    Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim act As ProfileWizardAction = _
           CType(obj, ProfileWizardAction)
        If act Is Nothing Then Return 0
        Return Me.Description.CompareTo(act.Description)
    End Function
    Protected Sub ColumnTitle(ByVal args As ProfileWizardActionExecutionContext, ByVal amd As AnsiMetaDataObject)
        If Not args.titlesAlreadyAdded.Contains(amd) Then
            args.rtf.Append("\b " & amd.Item(AnsiMetaDataObject.Level.Column) & "\b0\par ")
            args.titlesAlreadyAdded.Add(amd)
        End If
    End Sub
End Class
Public Class ProfileWizardActionExecutionContext
    Public rtf As New System.Text.StringBuilder
    Public titlesAlreadyAdded As New System.Collections.Generic.List(Of AnsiMetaDataObject)
End Class
