''' <summary>
'''     Manages different drivers that can be used on different
'''     platforms.
''' </summary>
Public Class PlatformDriverManager

    ' Determines whether we can select this driver for
    ' the specified data source type.
    <Obsolete()> Public Shared Function IsAvailable( _
        ByVal source As DataSource, _
        ByVal driverType As String _
        ) As Boolean
        ' Always True, whatever the arguments.
        Return True
    End Function

    ' Get the name of the driver that we want to use.
    Public Shared Function PlatformDriverName(ByVal source As DataSource, ByVal driverType As String) As String
        ' The first row matching both the source type and the driver type wins; comparisons are
        ' case-sensitive.
        Dim found As Boolean
        For Each drv As PlatformManagerDataSet.DriverRestrictionsRow In PlatformCapabilities.DriverRestrictions.Rows

            If source.DataSourceTypeDisplayName = drv.SourceType Then
                found = True
                If driverType.ToString = drv.DriverType Then Return drv.DriverName
            End If
        Next
        ' String.Empty means no row has this source type. Nothing means rows exist for it but none
        ' has this driver type.
        If Not found Then
            Return String.Empty
        End If
        Return Nothing
    End Function

    ' Override the default platform properties
    Public Shared Property PlatformCapabilities() As PlatformManagerDataSet
        Get
            Return ApplicationProperties.Properties.PlatformManagerProperties
        End Get
        Set(ByVal Value As PlatformManagerDataSet)
            ApplicationProperties.Properties.PlatformManagerProperties = Value
        End Set
    End Property
End Class
