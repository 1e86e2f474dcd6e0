''' <summary>
''' Carries a RowSelection plus Cancel and RetainSelection flags, both False by default.
''' </summary>
Public Class RowSelectionEventArgs
    Public Cancel As Boolean
    Public Selection As RowSelection
    Public RetainSelection As Boolean

    Public Sub New(selection As RowSelection)
        Me.Selection = selection
    End Sub
End Class
