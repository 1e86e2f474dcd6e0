''' <summary>A ListChangedEventArgs that also carries the item concerned.</summary>
Public Class ExtendedListChangedEventArgs : Inherits System.ComponentModel.ListChangedEventArgs
    Public ReadOnly Value As Object

    Public Sub New(ByVal t As System.ComponentModel.ListChangedType, ByVal index As Integer, ByVal value As Object)
        MyBase.New(t, index)
        Me.Value = value
    End Sub
End Class
