Public Interface IPasswordProvider
    ''' <summary>Returns the password, or throws PasswordChallengeCancelledException when the user cancels.</summary>
    Function RequestPassword(ByVal prompt As String, ByVal key As String) As String
End Interface
