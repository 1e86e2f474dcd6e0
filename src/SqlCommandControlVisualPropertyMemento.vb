''' <summary>
''' The SQL editor's layout, stored under the command's identifier: the height of the command text
''' box above the result grid.
''' </summary>
Public Class SqlCommandControlVisualPropertyMemento
    Inherits SetMemento

    Public CommandTextBoxHeight As Integer

    Public Sub New()
        MyBase.New()
    End Sub

End Class
