''' <summary>
''' Mutable pair of untyped Key and Value fields, settable through the constructor.
''' </summary>
Public Class KeyValuePair
	Public Key As Object
	Public Value As Object
	Public Sub New()

	End Sub

	Public Sub New(ByVal k As Object, ByVal v As Object)
		Me.Key = k
		Me.Value = v
	End Sub
End Class 'KeyValuePair
