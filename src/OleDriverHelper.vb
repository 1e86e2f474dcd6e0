' Builds a table of OLE DB providers by scanning every class registered under CLSID in the
' registry. A class counts as a provider when it has an "OLE DB Provider" subkey. Its row takes
' the Driver name from the class's ProgID key and the Description from that provider subkey.
Imports Microsoft.Win32

Public Class OleDriverHelper
    Public Shared Function SearchOleDbProviders() As DataTable
        Dim drivers As DataTable = New DataTable("OleDBDrivers")

        Dim column0 As DataColumn = drivers.Columns.Add("Driver", GetType(String))
        Dim column1 As DataColumn = drivers.Columns.Add("Description", GetType(String))

        Dim myKey As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID", False)
        Dim subKeyNames() As String = myKey.GetSubKeyNames()

        Dim i As Integer
        For i = 0 To subKeyNames.Length - 1
            Dim activeKey As RegistryKey
            Dim subKey As RegistryKey
            activeKey = myKey.OpenSubKey(subKeyNames(i), False)
            ' Classes without this subkey are skipped and add no row.
            subKey = activeKey.OpenSubKey("OLE DB Provider")

            If subKey IsNot Nothing Then
                Dim row As DataRow = drivers.NewRow
                Dim valueNames() As String = subKey.GetValueNames
                Dim progIdKey As RegistryKey = activeKey.OpenSubKey("ProgID", False)
                If progIdKey IsNot Nothing Then
                    ' The ProgID is read under the name of the provider subkey's first value. When
                    ' there is no ProgID key, the Driver column stays DBNull.
                    If valueNames.Length > 0 Then row.Item(column0) = progIdKey.GetValue(valueNames(0))
                    progIdKey.Close()
                End If
                valueNames = subKey.GetValueNames
                If valueNames.Length > 0 Then row.Item(column1) = subKey.GetValue(valueNames(0))
                drivers.Rows.Add(row)
                subKey.Close()
            End If
            activeKey.Close()

        Next i
        myKey.Close()

        drivers.AcceptChanges()
        Return drivers
    End Function

End Class
