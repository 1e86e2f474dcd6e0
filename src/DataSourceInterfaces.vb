' The capabilities a data source kind offers; the editor shows a field for each one implemented.

Public Interface INetworkLocation
    Property NetworkLocation() As NetworkAddress
End Interface

Public Interface ICatalog
    Property Catalog() As String
End Interface

Public Interface ISchema
    Property Schema() As String
End Interface

Public Interface IDatabase
    Property Database() As String
End Interface

Public Interface IUsername
    Property Username() As String
End Interface

Public Interface IIntegratedSecurity
    Property UseIntegratedSecurity() As Boolean
End Interface

Public Interface IFileSystemDataSource
    Property DataSourcePath() As DataSourcePath
End Interface

Public Interface IColumnNameFunctionSuffix
    Function Suffix() As String
End Interface

''' <summary>Win32_LogicalDisk DriveType codes.</summary>
Public Enum DiskTypeEnum
    Unknown = 0
    NoRootDirectory = 1
    RemovableDisk = 2
    LocalDisk = 3
    NetworkDrive = 4
    CompactDisc = 5
    RAMDisk = 6
End Enum
