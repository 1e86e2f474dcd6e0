''' <summary>
''' Adds a "Quick Statistics" item, bound to a grid, to a menu. A click builds a summary table from
''' the grid's data source through DatasetHelper.GenerateSummaryTable. The table is shown in a
''' 640x320 editor form titled after the grid's form and sharing that form's MDI parent. Any
''' exception on the way is shown in an error message box.
''' </summary>
Public Class DataGridQuickStatsHelper
  Public Shared Sub AddQuickStatsMenuItem( _
   ByVal dg As C1.Win.C1TrueDBGrid.C1TrueDBGrid, _
   ByVal menuItems As System.Windows.Forms.Menu.MenuItemCollection)
    Dim s1 As New C1TrueDBGridHelperMenuItem()
    s1.Text = "Quick Statistics"
    s1.Grid = dg
    AddHandler s1.Click, AddressOf QuickStatisticsMenuItem_Click
    menuItems.Add(s1)
  End Sub

  Private Shared Sub QuickStatisticsMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
    Try
      Dim m As C1TrueDBGridHelperMenuItem = CType(sender, C1TrueDBGridHelperMenuItem)
      Dim dt As DataTable = DatasetHelper.GenerateSummaryTable(m.Grid.DataSource)
      Dim parentForm As Form = m.Grid.FindForm
      Dim f As Form = EditorFormFactory.CreateDefaultEditorForm("Quick Statistics " & parentForm.Text, dt)
      f.MdiParent = parentForm.MdiParent
      f.Size = New System.Drawing.Size(640, 320)
      f.Show()
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Quick Statistics", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

End Class
