''' <summary>
''' The ConnectionString of each data source that the Community Edition doesn't serve throws
''' this, so any step that needs a connection string stops here.
''' </summary>
Public Class CommunityEditionException
	Inherits Exception

	Public Sub New()
		MyBase.New("Sorry, this action is not supported in the Community Edition!" & vbCrLf & _
			"Please contact customer support for other options.")
	End Sub
End Class
