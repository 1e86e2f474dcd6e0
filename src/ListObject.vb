''' <summary>
''' Pairs display and replacement text; ToString returns the display text alone.
''' </summary>
Public Class ListObject
    Public DisplayString As String
    Public ReplacementString As String
    Public Overrides Function ToString() As String
        Return Me.DisplayString
    End Function
End Class
