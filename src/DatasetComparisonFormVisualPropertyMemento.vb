''' <summary>
''' Saves and restores the comparison window's layout through the base control memento.
''' </summary>
Public Class DatasetComparisonFormVisualPropertyMemento
    Inherits ControlVisualPropertyMemento

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal c As Control, ByVal id As String)
        MyBase.New(c, id)
    End Sub

End Class
