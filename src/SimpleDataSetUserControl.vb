''' <summary>
''' A read-only result grid with the usual grid tools (Grid views, Next Selection, Quick
''' Statistics, byte array viewers, copy) and a row count. Built with a repository object handle it
''' also takes part in row highlighting under that object's identifier: its selections are sent to
''' the other views of the object, and theirs are shown here.
''' </summary>
Public Class SimpleDataSetUserControl
    Implements IHighlightRows

    Private _dv As DataView
    Private _hand As RepositoryObjectHandle

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal dt As DataTable)
        Me.New(Nothing, If(dt Is Nothing, Nothing, New DataView(dt)))
        If dt IsNot Nothing Then Me.Text = dt.TableName
    End Sub

    Public Sub New(ByVal dv As DataView)
        Me.New(Nothing, dv)
    End Sub

    Public Sub New(ByVal hand As RepositoryObjectHandle, ByVal dv As DataView)
        Me.New()
        _hand = hand
        _dv = dv
        If hand IsNot Nothing Then Me.Text = hand.Description
    End Sub

#End Region

    Private Sub SimpleDataSetUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DesignMode Then Exit Sub
        Try
            DataGridHelper.SetupDefaultGrid(Grid)
            DataGridHelper.BuildGridDataViewSubMenu(Grid, GridContextMenu.MenuItems)
            DataGridHelper.AddNavigateNextSelection(Grid, GridContextMenu.MenuItems)
            DataGridQuickStatsHelper.AddQuickStatsMenuItem(Grid, GridContextMenu.MenuItems)
            Grid.ContextMenu = GridContextMenu
            bindGrid()
            ' ParentForm is only known once the control sits on its form.
            RowHighlightManager.Attach(DirectCast(Me, IHighlightRows), ParentForm)
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private _blobMenuItem As MenuItem

    ''' <summary>
    ''' Binds the view (adding the unbound columns byte arrays need), formats and sizes the columns
    ''' and rebuilds the byte array submenu, which depends on the columns.
    ''' </summary>
    Private Sub bindGrid()
        Try
            DataGridHelper.SetupDefaultAppearance(Grid, _dv)
            If _blobMenuItem IsNot Nothing Then
                GridContextMenu.MenuItems.Remove(_blobMenuItem)
                _blobMenuItem = Nothing
            End If
            If _dv IsNot Nothing Then
                _blobMenuItem = DataGridHelper.ConditionallyAddViewBlobSubMenu(Grid, GridContextMenu.MenuItems)
                RemoveHandler _dv.ListChanged, AddressOf dataView_ListChanged
                AddHandler _dv.ListChanged, AddressOf dataView_ListChanged
            End If
        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
        populateRowCount()
    End Sub

    Private Sub unhookView()
        If _dv IsNot Nothing Then RemoveHandler _dv.ListChanged, AddressOf dataView_ListChanged
    End Sub

    Private Sub dataView_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        If e.ListChangedType = System.ComponentModel.ListChangedType.Reset _
                OrElse e.ListChangedType = System.ComponentModel.ListChangedType.ItemAdded _
                OrElse e.ListChangedType = System.ComponentModel.ListChangedType.ItemDeleted Then
            populateRowCount()
        End If
    End Sub

    Private Sub populateRowCount()
        Try
            RowCountStatusBar.Text = DataGridHelper.RowCountText(Grid)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SimpleDataSetUserControl_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
        unhookView()
    End Sub

#Region " Row highlighting "

    Private Sub Grid_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles Grid.SelChange
        Try
            If _hand Is Nothing Then Exit Sub
            RowHighlightManager.Highlight(Me, New RowHighlightManagerArgs(_hand.Identifier, DataGridHelper.GetSelectedDataRowIndicies(Grid)))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only selections made on this view's own object are shown; a grid built without a handle
    ''' shows none.
    ''' </summary>
    Public Sub SelectRows(ByVal Identifier As String, ByVal indices() As Integer, ByVal retainSelection As Boolean) Implements IHighlightRows.SelectRows
        Try
            If _hand Is Nothing OrElse _hand.Identifier <> Identifier Then Exit Sub
            DataGridHelper.IHighlightRowsSelectRows(Grid, indices, retainSelection)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ClearSelection() Implements IHighlightRows.ClearSelection
        Grid.SelectedRows.Clear()
    End Sub

    Public Sub NavigateToFirstSelection() Implements IHighlightRows.NavigateToFirstSelection
        DataGridHelper.NavigateToFirstSelectedRow(Grid)
    End Sub

#End Region

End Class
