''' <summary>
''' Shared helpers that show modal message boxes for repository, data source connection, encryption,
''' rule tree and report events, keeping prompt text, buttons and icons in one place. Prompts that
''' ask a question return the MsgBoxResult for callers to compare, except the two password cache
''' prompts, which return True only when OK is pressed. Texts built from an exception append its
''' Message, and those built from a data source or rule use its ToString or Description. The two
''' DataSourceConnectionFailed overloads are chosen by the argument's declared type, so only a
''' PasswordChallengeCancelledException typed as such gets the cancelled password text.
''' </summary>
Public Class MessageBoxes
    Public Shared Function RepositoryNotExistCreateYN() As MsgBoxResult
        Return MsgBox("Repository does not exist, create a new one?", MsgBoxStyle.YesNo, "Create New Repository")
    End Function
    Public Shared Sub UnableToConnectToRepository(ByVal ex As Exception)
        MsgBox("Unable to connect to repository " & ex.Message, MsgBoxStyle.Critical, "Connection Failed")
    End Sub
    Public Shared Sub UnableToCreateRepository(ByVal ex As Exception)
        MsgBox("Unable to create repository. Please check that you have write permissions and the directory is not a network or shared drive." & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Creation Failed")
    End Sub
    Public Shared Function ConnectToRepositoryYN(ByVal rep As Repository) As MsgBoxResult
        Dim msg As String = "Connect to " & rep.DataSource.ToString
        Return MsgBox(msg, MsgBoxStyle.YesNo, "Connect to new repository?")
    End Function
    Public Shared Sub DataSourceConnectionFailed(ByVal ds As DataSource, ByVal ex As PasswordChallengeCancelledException)
        MsgBox("Connection to " & ds.ToString & " failed because the password was cancelled", MsgBoxStyle.Critical, "Connection failed")
    End Sub
    Public Shared Sub DataSourceConnectionFailed(ByVal ds As DataSource, ByVal ex As Exception)
        MsgBox("Connection to " & ds.ToString & " failed: " & ex.Message, MsgBoxStyle.Critical, "Connection failed")
    End Sub
    Public Shared Function DataSourceConnectionFailedPasswordCancelledContinueYesNo(ByVal ds As DataSource) As MsgBoxResult
        Return MsgBox("Connection to " & ds.ToString & " cancelled." & vbCrLf & vbCrLf & "Continue with save?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Connection failed")
    End Function
    Public Shared Function DataSourceConnectionFailedYesNo(ByVal ds As DataSource, ByVal ex As Exception) As MsgBoxResult
        Return MsgBox("Connection to " & ds.ToString & " failed: " & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Continue with save?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Connection failed")
    End Function
    Public Shared Function DataSourceConnectionFailedRetryYesNo(ByVal ds As DataSource, ByVal ex As Exception) As MsgBoxResult
        Return MsgBox("Connection to " & ds.ToString & " failed: " & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Retry?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Connection failed")
    End Function
    Public Shared Function DataViewFilterBuildFailed() As MsgBoxResult
        Return MsgBox("The filter in use could not be applied to the current results set", MsgBoxStyle.Critical, "Error appying filter")
    End Function
    Public Shared Function SaveChangesYNC(ByVal objName As String) As MsgBoxResult
        Dim msg As String = "Save changes to " & objName & "?"
        Return MsgBox(msg, MsgBoxStyle.Critical + MsgBoxStyle.YesNoCancel, "Save changes?")
    End Function
    Public Shared Function ClearAllDataSourcePasswordsCache() As Boolean
        Return MsgBox("Clear all cached data source passwords?", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel, "Clear All?") = MsgBoxResult.Ok
    End Function
    Public Shared Function ClearDataSourcePasswordCache() As Boolean
        Return MsgBox("Clear cached data source passwords?", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel, "Clear password?") = MsgBoxResult.Ok
    End Function
    
    Public Shared Sub CouldNotDecryptObject()
        MsgBox("Unable to decrypt the object, check passphrase and Caps Lock?", MsgBoxStyle.Critical, "Unable to decrypt")
    End Sub
    Public Shared Sub CouldNotChangeEncryption()
        MsgBox("Unable to change the encryption settings, check passphrase and Caps Lock?", MsgBoxStyle.Critical, "Unable to change encryption")
    End Sub
    Public Shared Sub DefaultEncryptionClear()
        MsgBox("New objects will not be encrypted", MsgBoxStyle.Exclamation, "Default encryption cancelled")
    End Sub
    Public Shared Function DefaultEncryptionClearUseExistingYN() As MsgBoxResult
        Return MsgBox("New objects will not be encrypted, would you like to use an existing passphrase?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, "Default encryption cancelled")
    End Function
    Public Shared Sub CouldDecryptObject()
        MsgBox("Passphrase has been verified.", MsgBoxStyle.OkOnly, "Passphrase verified.")
    End Sub
    Public Shared Sub PassphraseCanceled()
        MsgBox("Passphrase challenged was aborted.", MsgBoxStyle.Critical, "Passphrase aborted.")
    End Sub
    Public Shared Sub CantEditAPassphrase()
        MsgBox("You cannot edit a passphrase once created, you should create a new passphrase and migrate any objects.", MsgBoxStyle.OkOnly, "Passphrases are immuatable.")
    End Sub
    Public Shared Sub CantOpenObject()
        MsgBox("Could not open the object, it may have been deleted.", MsgBoxStyle.Critical, "Could not open object.")
    End Sub
    Public Shared Function DeleteRuleAndChildrenOKCancel(ByVal r As RuleTreeRule) As MsgBoxResult
        Return MsgBox("Delete rule " & r.Description & " and any children?", MsgBoxStyle.OkCancel, "Delete Rule?")
    End Function
    Public Shared Function DeleteAllRulesOKCancel() As MsgBoxResult
        Return MsgBox("Delete entire segmentation tree?", MsgBoxStyle.OkCancel, "Delete all segments?")
    End Function
    Public Shared Function TooManySegmentValuesProceedAnywayYN() As MsgBoxResult
        Return MsgBox("There are a large number of values, proceed?", MsgBoxStyle.YesNo, "Proceed with segmentation?")
    End Function
    Public Shared Sub SummaryReportFailed(ByVal ex As Exception)
        MsgBox("Could not generate summary: " & ex.Message, MsgBoxStyle.Critical, "Error")
    End Sub
    Public Shared Sub SummaryReportFailedNoExcel(ByVal filename As String, ByVal ex As Exception)
        MsgBox("Could not start process to open " & filename & ": " & ex.Message, MsgBoxStyle.Critical, "Error starting Excel")
    End Sub
    Public Shared Sub AllValuesNull()
        MsgBox("All the selected values were Null.", MsgBoxStyle.OkOnly, "All values were Null")
    End Sub
    Public Shared Function ObjectExecutionFailedContinueYN(ByVal ex As Exception) As MsgBoxResult
        Return MsgBox("An object execution failed:" & vbNewLine & ex.Message & vbNewLine & "Continue?", MsgBoxStyle.YesNo, "Continue with execution?")
    End Function


End Class
