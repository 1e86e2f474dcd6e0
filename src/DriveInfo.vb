' Runs a WMI query for the logical disks and copies each disk's properties into a DriveInfo. The
' DriveInfo constructor reads each property inside its own Try, so a read that fails leaves that
' field at its default while the other fields still fill.
Imports System.Management

Public Class ManagementInfoHelper

    Private Sub GetLogicalDrives()
        Dim lvi As ListViewItem
        Dim driveInfo As DriveInfo
        Dim query As New ManagementObjectSearcher("SELECT * FROM Win32_LogicalDisk")
        Dim logicalDisks As ManagementObjectCollection = query.Get
        Dim mo As ManagementObject
        For Each mo In logicalDisks
            driveInfo = New DriveInfo(mo)
            lvi = New ListViewItem(driveInfo.DeviceID)
        Next
    End Sub

End Class


Public Class DriveInfo
    Public DriveType As DiskTypeEnum
    Public DeviceID As String
    Public VolumeName As String
    Public VolumeSerialNumber As String
    Public VolumeSize As Double
    Public volumeFreeSize As Double

    Public ReadOnly Property DriveLetter() As String
        Get
            Return DeviceID
        End Get
    End Property

    Public Sub New(ByVal mo As ManagementObject)
        Try
            ' The WMI value is turned into a string, and Visual Basic converts that string to the
            ' enum; a missing or non-numeric value throws, and the field keeps its default.
            DriveType = mo("DriveType").ToString
        Catch ex As Exception
        End Try
        Try
            ' A null property is assigned as Nothing here without throwing.
            DeviceID = mo("DeviceID")
        Catch ex As Exception
        End Try
        Try
            VolumeName = mo("VolumeName")
        Catch ex As Exception
        End Try
        Try
            VolumeSerialNumber = mo("VolumeSerialNumber")
        Catch ex As Exception
        End Try
        Try
            ' Size and free space go through ToString and back to Double, so a null property
            ' throws on ToString and the field stays 0.
            VolumeSize = mo("size").ToString
        Catch ex As Exception
        End Try
        Try
            volumeFreeSize = mo("freespace").ToString
        Catch ex As Exception
        End Try
    End Sub

End Class
