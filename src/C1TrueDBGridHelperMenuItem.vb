''' <summary>
''' Menu item that carries a public reference to a C1TrueDBGrid.
''' </summary>
Public Class C1TrueDBGridHelperMenuItem
	Inherits System.Windows.Forms.MenuItem
	Public Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Public Sub New()

	End Sub
End Class 'C1TrueDBGridHelperMenuItem
