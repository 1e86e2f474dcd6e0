''' <summary>
''' Data binding that shows a Nothing source value as an empty string and writes an empty string
''' back to the source as Nothing.
''' </summary>
Public Class EmptyStringNothingBinding
	Inherits Binding
	Public Sub New(ByVal propertyName As String, ByVal dataSource As Object, ByVal dataMember As String)
		MyBase.New(propertyName, dataSource, dataMember)
		' Format runs as data flows to the control and Parse as it flows back, so each handler
		' covers one direction.
		AddHandler Format, AddressOf Me.NothingToEmptyString
		AddHandler Parse, AddressOf Me.EmptyStringToNothing
	End Sub

	Private Shared Sub NothingToEmptyString(ByVal sender As Object, ByVal cevent As ConvertEventArgs)
		If cevent.DesiredType Is GetType(String) AndAlso cevent.Value Is Nothing Then
			cevent.Value = String.Empty
		End If
	End Sub

	Private Shared Sub EmptyStringToNothing(ByVal sender As Object, ByVal cevent As ConvertEventArgs)
		If cevent.DesiredType Is GetType(String) AndAlso CStr(cevent.Value) = "" Then
			cevent.Value = Nothing
		End If
	End Sub
End Class 'EmptyStringNothingBinding
