' Supplies one shared renderer that draws tool strips as the system renderer does, since the
' border override only calls the base.
Imports System.Windows.Forms

Public Class CitrusToolStripRenderer
    Inherits ToolStripSystemRenderer

    ''' <summary>
    ''' Built once when the class is first used, and GetInstance returns this same object every
    ''' time.
    ''' </summary>
    Private Shared _instance As ToolStripRenderer = New CitrusToolStripRenderer
    Public Shared Function GetInstance() As ToolStripRenderer
        Return _instance
    End Function

    Private Sub New()
        MyBase.New()
    End Sub


    Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)
        MyBase.OnRenderToolStripBorder(e)
    End Sub

End Class
