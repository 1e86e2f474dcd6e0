''' <summary>
''' Defines how a value is read from a data row for comparing and sorting. A mapping is bound to a
''' table by Configure and then reads rows through Map. Description gives its label, and LastError
''' holds the last configuration error. The column mapping caches the column's index, and the
''' upper-case, lower-case and trim mappings reuse that index and pass nulls on as DBNull. Two
''' mappings are equal when they have the same runtime type and, where the subclass adds them, the
''' same column name and format string.
''' </summary>
Public MustInherit Class DataRowItemMapping
	Implements ICloneable
	Public LastError As String

	Public MustOverride Function Map(ByVal dr As DataRow) As Object
	Public MustOverride Function Description() As String
	Public MustOverride Sub Configure(ByVal dt As DataTable)

	Public Function HasErrors() As Boolean
		' Under Visual Basic string comparison, Nothing equals an empty string, so a LastError
		' cleared to Nothing counts as no error.
		Return (Me.LastError <> "")
	End Function
	Public Function Clone() As Object Implements System.ICloneable.Clone
		' This is a shallow copy, so a copied column mapping keeps the cached column index and can
		' Map rows without another Configure.
		Return MyBase.MemberwiseClone
	End Function
	Public Overrides Function Equals(ByVal o As Object) As Boolean
		' Equality here is by exact runtime type only; subclasses add their own fields on top of
		' this test.
		Return o IsNot Nothing AndAlso o.GetType() Is Me.GetType()
	End Function

End Class

Public Class DataRowNullItemMapping
	Inherits DataRowItemMapping
	Public Sub New()
	End Sub
	Public Overrides Sub Configure(ByVal dt As DataTable)
		Me.LastError = Nothing
	End Sub
	Public Overrides Function Description() As String
		Return "Null"
	End Function
	Public Overrides Function Map(ByVal dr As System.Data.DataRow) As Object
		Return DBNull.Value
	End Function
End Class
Public Class DataRowColumnItemMapping
	Inherits DataRowItemMapping

	''' <summary>
	''' This stays -1 until Configure finds the column; Map reads this cached index instead of
	''' looking up the name for every row.
	''' </summary>
	Private _columnIndex As Integer = -1
	Private _columnName As String

	Public Sub New()
	End Sub

	Public Sub New(ByVal colName As String)
		Me.ColumnName = colName
	End Sub
	Public ReadOnly Property ColumnIndex() As Integer
		Get
			Return _columnIndex
		End Get
	End Property
	Public Property ColumnName() As String
		Get
			Return Me._columnName
		End Get
		Set(ByVal Value As String)
			Me._columnName = Value
			' A new name drops the cached index, so Configure has to run again before Map is
			' called.
			Me._columnIndex = -1
		End Set
	End Property
	Public Overrides Sub Configure(ByVal dt As DataTable)
		Me.LastError = Nothing
		' DataColumnCollection.IndexOf returns -1 for an unknown name; that case is recorded in
		' LastError and also thrown as an ArgumentException.
		_columnIndex = dt.Columns.IndexOf(Me.ColumnName)
		If _columnIndex < 0 Then
			Me.LastError = "The input set does not contain a column called " & Me.ColumnName
			Throw New ArgumentException(LastError)
		End If
	End Sub
	Public Overrides Function Description() As String
		Return Me.ColumnName
	End Function
	Public Overrides Function Map(ByVal dr As DataRow) As Object
		Return dr(_columnIndex)
	End Function
	Public Overrides Function Equals(ByVal o As Object) As Boolean
		If MyBase.Equals(o) AndAlso CType(o, DataRowColumnItemMapping).ColumnName = Me.ColumnName Then
			Return True
		Else
			Return False
		End If
	End Function
End Class
Public MustInherit Class DataRowUnaryItemMapping
	Inherits DataRowColumnItemMapping
	Public Sub New()
	End Sub
	Public Sub New(ByVal colName As String)
		MyBase.New(colName)
	End Sub
End Class
Public Class DataRowToUpperItemMapping
	Inherits DataRowUnaryItemMapping
	Public Sub New()
	End Sub
	Public Sub New(ByVal colName As String)
		MyBase.New(colName)
	End Sub
	Public Overrides Function Map(ByVal dr As DataRow) As Object
		' This uses the index cached by Configure. CStr converts non-string cells before the case
		' change, and null cells stay DBNull so that nulls still sort first.
		If Not dr.IsNull(ColumnIndex) Then
			Return CStr(dr(ColumnIndex)).ToUpper()
		Else
			Return DBNull.Value
		End If
	End Function
	Public Overrides Function Description() As String
		Return "ToUpper " & ColumnName
	End Function
End Class
Public Class DataRowToLowerItemMapping
	Inherits DataRowUnaryItemMapping
	Public Sub New()
	End Sub
	Public Sub New(ByVal colName As String)
		MyBase.New(colName)
	End Sub
	Public Overrides Function Map(ByVal dr As DataRow) As Object
		If Not dr.IsNull(ColumnIndex) Then
			Return CStr(dr(ColumnIndex)).ToLower()
		Else
			Return DBNull.Value
		End If
	End Function
	Public Overrides Function Description() As String
		Return "ToLower " & ColumnName
	End Function
End Class
Public Class DataRowTrimItemMapping
	Inherits DataRowUnaryItemMapping
	Public Sub New()
	End Sub
	Public Sub New(ByVal colName As String)
		MyBase.New(colName)
	End Sub
	Public Overrides Function Map(ByVal dr As DataRow) As Object
		If Not dr.IsNull(ColumnIndex) Then
			Return CStr(dr(ColumnIndex)).Trim()
		Else
			Return DBNull.Value
		End If
	End Function
	Public Overrides Function Description() As String
		Return "Trim " & ColumnName
	End Function
End Class

Public MustInherit Class DataRowFormatStringConversionComparisonMapping
	Inherits DataRowColumnItemMapping
	Private _formatString As String

	Public Sub New()
	End Sub
	Public Sub New(ByVal colName As String)
		MyBase.New(colName)
	End Sub
	Public Property FormatString() As String
		Get
			Return Me._formatString
		End Get
		Set(ByVal Value As String)
			Me._formatString = Value
		End Set
	End Property

	Public Overrides Function Equals(ByVal o As Object) As Boolean
		' Two format-string mappings are equal only when they share type, column name and format
		' string.
		If MyBase.Equals(o) AndAlso CType(o, DataRowFormatStringConversionComparisonMapping).FormatString = Me.FormatString Then
			Return True
		Else
			Return False
		End If
	End Function
End Class
