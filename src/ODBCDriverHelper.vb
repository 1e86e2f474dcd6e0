' Lists the ODBC drivers installed on the machine as a one-column table, reading the driver names
' from the local machine registry.
Imports Microsoft.Win32

Public Class ODBCDriverHelper
    Public Shared Function SearchODBCProviders() As DataTable
        Dim drivers As DataTable = New DataTable("ODBCDBDrivers")

        Dim column0 As DataColumn = drivers.Columns.Add("Driver", GetType(String))

        Dim myKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers", False)
        ' Each driver is a value name under this key rather than a subkey, so reading the value
        ' names gives one row per driver.
        Dim subKeyNames() As String = myKey.GetValueNames()
        myKey.Close()

        Dim i As Integer
        For i = 0 To subKeyNames.Length - 1
            Dim row As DataRow = drivers.NewRow
            row(column0) = subKeyNames(i)
            drivers.Rows.Add(row)
        Next i

        drivers.AcceptChanges()
        Return drivers
    End Function

End Class
