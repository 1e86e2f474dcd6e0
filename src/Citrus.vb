Public Class Citrus

    ''' <summary>
    ''' Return the root of where to store or look for config data
    ''' </summary>
    ''' <returns>A String that represent the File System path</returns>
    Public Shared Function ApplicationDataRoot() As String
        ' The result has no trailing separator, and the folder is not created here.
        Return String.Concat(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), "\Vendor Software")
    End Function

End Class
