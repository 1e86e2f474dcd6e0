''' <summary>
''' Thrown when a password prompt is cancelled; Repository.VerifyStructure rethrows it unwrapped.
''' </summary>
Public Class PasswordChallengeCancelledException : Inherits ApplicationException
    Public Sub New()
        MyBase.New("The password request was cancelled")
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
