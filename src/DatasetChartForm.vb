' Hosts an editable chart of a DatasetChartRepositoryObject in a C1Chart control, alongside a tree
' of data sources and their series and a separate properties window. The chart object is either
' supplied to a constructor or built in the Shown handler. Each edit changes _dsc, then calls
' ChartChanged to set HasChanges and disable Execute, then redraws through _dsc.Render, while
' Refresh rebuilds the whole tree from _dsc. Dragging on the chart draws one alarm zone in data
' coordinates, which SendIRowSelectedToEditor turns into a row filter whose rows are highlighted
' in the source's editor. Closing asks to save unsaved edits, records the properties window's
' rectangle for the form's memento and then closes that window.
Imports C1.Win.C1Chart

Public Class DatasetChartForm

    Inherits Form
    Implements IVisualPropertyMemento

    ''' <summary>
    ''' The chart being edited, supplied directly by one constructor or created in the Shown
    ''' handler, and read by most members after that.
    ''' </summary>
    Private _dsc As DatasetChartRepositoryObject
    Private _rep As Repository
    ''' <summary>
    ''' Handles passed to a constructor to seed a new chart; read only in the Shown handler when no
    ''' chart was supplied.
    ''' </summary>
    Private _initHands As RepositoryObjectHandleCollection
    ''' <summary>
    ''' Set by ChartChanged and cleared only after Persist returns in SaveChart; the Closing handler
    ''' uses it both to decide whether to prompt and to tell whether a save worked.
    ''' </summary>
    Private HasChanges As Boolean
    ''' <summary>
    ''' Set just before the properties window is really closed, so its FormClosing handler lets that
    ''' close through instead of hiding the window.
    ''' </summary>
    Private ThisFormClosing As Boolean

    ''' <summary>
    ''' The other constructors chain to this one, so the designer's controls exist before any field
    ''' is set.
    ''' </summary>
    Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Starts a new chart from a single handle, wrapped in a one-item collection so Shown treats it
    ''' like the collection overload.
    ''' </summary>
    Sub New(ByVal rep As Repository, ByVal hand As RepositoryObjectHandle)
        Me.New()
        _rep = rep
        _initHands = New RepositoryObjectHandleCollection(hand)
    End Sub

    Sub New(ByVal rep As Repository, ByVal hands As RepositoryObjectHandleCollection)
        Me.New()
        _rep = rep
        _initHands = hands
    End Sub

    ''' <summary>
    ''' Opens an existing chart; because _dsc is already set, Shown skips creation and does not open
    ''' the properties window automatically.
    ''' </summary>
    Sub New(ByVal rep As Repository, ByVal dsc As DatasetChartRepositoryObject)
        Me.New()
        _rep = rep
        _dsc = dsc
    End Sub

    ''' <summary>
    ''' Every edit path calls this; Execute is turned back on only by SaveChart or by Refresh when
    ''' the object reports Unchanged.
    ''' </summary>
    Private Sub ChartChanged()
        HasChanges = True
        ExecuteToolStripButton.Enabled = False
    End Sub

    Private Sub PropFormClose()
        ' Must be set before Close, otherwise PropFormFormClosing would cancel the close and
        ' merely hide the window.
        ThisFormClosing = True
        PropertiesForm.Close()
        ' Close leaves a window that was never shown undisposed, with the panel's controls in it.
        PropertiesForm.Dispose()
    End Sub

    Private Sub PropFormFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' A user closing the properties window only hides it, keeping the panel and its rectangle;
        ' closes for other reasons, or from PropFormClose, pass through.
        If Not ThisFormClosing AndAlso e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            ShowPropertiesForm(False)
        End If
    End Sub

    ''' <summary>
    ''' Properties window rectangle captured when this form closes and carried into the form's
    ''' memento by the State getter.
    ''' </summary>
    Private PropertiesFormMememto As ControlVisualPropertyMemento
    ''' <summary>
    ''' Rectangle saved on each hide and reapplied on the next show.
    ''' </summary>
    Private HiddenPropertiesFormMemento As ControlVisualPropertyMemento

    Private _PropertiesForm As Form
    ''' <summary>
    ''' Lazily builds a separate MDI child of this form's MDI parent and moves PropertiesPanel into
    ''' it, sized to the panel before docking it to fill; later calls return the same window. The
    ''' title reads _dsc, so this must not run before _dsc is set.
    ''' </summary>
    Private Function PropertiesForm() As Form
        If _PropertiesForm Is Nothing Then
            Dim pf As New Form
            pf.Text = _dsc.Description & " Properties"
            pf.ClientSize = PropertiesPanel.Size
            pf.MdiParent = MdiParent
            pf.Controls.Add(PropertiesPanel)
            PropertiesPanel.Location = Point.Empty
            PropertiesPanel.Dock = DockStyle.Fill
            PropertiesPanel.Visible = True
            AddHandler pf.FormClosing, AddressOf PropFormFormClosing
            _PropertiesForm = pf
        End If
        PropertiesForm = _PropertiesForm
    End Function

    Private Sub ShowPropertiesForm(ByVal show As Boolean)
        ' Keeps the menu check mark in step with visibility, which ToggleShowPropertiesForm reads
        ' to choose the next state.
        ShowPropertiesMenuItem.Checked = show
        If show Then
            PropertiesForm.Show()

            PropertiesForm.BringToFront()
            If HiddenPropertiesFormMemento IsNot Nothing Then
                ' Reapplied after Show so the saved rectangle replaces wherever Show placed the
                ' window.
                HiddenPropertiesFormMemento.SetRectangle(PropertiesForm)
            End If

        Else

            ' Save the rectangle on the UI thread so it is available
            HiddenPropertiesFormMemento = New ControlVisualPropertyMemento(PropertiesForm)

            PropertiesForm.Hide()

        End If
    End Sub

#Region "Form Initialisation and Closing sequence"

    Private Sub DatasetChartForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Try

            Chart.Reset()
            ' The panel is shown in the separate properties window, so it stays hidden here until
            ' PropertiesForm reparents it and makes it visible.
            PropertiesPanel.Visible = False
            Chart.Dock = DockStyle.Fill
            Chart.BringToFront()

        Catch ex As Exception
            TraceLog.Log(ex)
        End Try

    End Sub

    Private Sub DatasetChartForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try

            ' With no handles the new chart starts empty; otherwise it is built from the handles
            ' given to the constructor.
            If _dsc Is Nothing Then
                If _initHands Is Nothing Then
                    _dsc = New DatasetChartRepositoryObject(_rep)
                Else
                    _dsc = New DatasetChartRepositoryObject(_rep, _initHands)
                End If
                ' An empty new chart opens its properties window so series can be added straight
                ' away.
                If _dsc.Series.Count = 0 Then
                    ShowPropertiesForm(True)
                End If
            End If

            Text = _dsc.Description
            ToolStripHelper.ManageExpandingToolStripItem(RepositoryObjectDescriptionToolStripItem)
            ' Subscribed once here; Refresh later assigns _dsc to this item on every rebuild.
            AddHandler RepositoryObjectDescriptionToolStripItem.DescriptionChanged, AddressOf descriptionChanged

            ' Fills the chart type drop-down, then Refresh builds the tree and draws the chart.
            Me.populateChartType()
            Me.Refresh()

        Catch ex As Exception
        End Try
    End Sub


    Private Sub DataSetChartForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try

            ' Yes saves and then closes. A failed save is logged and the form stays open with its
            ' edits.
            If HasChanges Then
                ' No falls through and closes without saving; Cancel keeps the form open.
                Dim ans As MsgBoxResult = MessageBoxes.SaveChangesYNC(_dsc.Description)
                If ans = MsgBoxResult.Cancel Then
                    e.Cancel = True
                    Exit Sub
                End If
                If ans = MsgBoxResult.Yes Then
                    SaveChart()
                    If HasChanges Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            End If

            ' Captured before PropFormClose disposes the window, so the State getter can still
            ' report its last rectangle.
            Me.PropertiesFormMememto = New ControlVisualPropertyMemento(PropertiesForm)
            PropFormClose()
        Catch ex As Exception
        End Try
    End Sub

#End Region


#Region "Form display"
    ''' <summary>
    ''' Rebuilds the view from _dsc: legends button, the source and series tree with fresh editor
    ''' controls, and the rendered chart. Execute is enabled only when _dsc reports Unchanged, so a
    ''' new or edited chart keeps it off.
    ''' </summary>
    Public Overrides Sub Refresh()
        Try

            MyBase.Refresh()
            Me.populateLegends()
            Me.populateSourcesAndSeries()
            Me.RedrawChart()
            RepositoryObjectDescriptionToolStripItem.Object = _dsc
            ExecuteToolStripButton.Enabled = _dsc.ObjectState = PersistanceStatus.Unchanged

        Catch ex As Exception
        End Try
    End Sub

    Private Sub RedrawChart()

        Try

            ' All drawing is delegated to the chart object, which applies its settings and series
            ' to the control.
            _dsc.Render(Chart)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Wired to a source control's AddSeries event; the sender is that control, whose DataSource
    ''' handle becomes the new series' source.
    ''' </summary>
    Private Sub addSeriesHandler(ByVal sender As Object)
        Me.addSeries(CType(sender, DataSeriesSourceUserControl))
    End Sub

    Private Sub addSeries(ByVal dsuc As DataSeriesSourceUserControl)

        Try

            Dim ds As DataSeries = _dsc.AddDataSeries(dsuc.DataSource)
            ChartChanged()
            ' Refresh recreates every tree node, so the new series can only be located afterwards,
            ' by reference, and selecting its node shows its editor.
            Me.Refresh()
            navigateToSeries(ChartTreeView.Nodes, ds)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Depth-first search for the node whose series control holds ds by reference; returns True at
    ''' the first match and False, the Boolean default, when none matches.
    ''' </summary>
    Private Function navigateToSeries(ByVal tnc As TreeNodeCollection, ByVal ds As DataSeries) As Boolean
        For Each tn As TreeNode In tnc
            Dim duc As DataSeriesUserControl = TryCast(tn.Tag, DataSeriesUserControl)
            If duc IsNot Nothing AndAlso duc.Series Is ds Then
                ChartTreeView.SelectedNode = tn
                Return True
            End If
            If navigateToSeries(tn.Nodes, ds) Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Matches the ShowHighlightedRows event signature of the controls and forwards to the
    ''' single-argument overload.
    ''' </summary>
    Private Sub SendIRowSelectedToEditor(ByVal sender As DataSeriesUserControl, ByVal series As DataSeries)
        Try
            SendIRowSelectedToEditor(series)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub populateChartType()
        Try

            Dim ti As ToolStripDropDownButton = ChartTypeToolStripDropDownButton
            ti.DropDown.Items.Clear()
            ' Items carry the enum names as text so the DropDownItemClicked handler can parse them
            ' back with Enum.Parse.
            ti.DropDown.Items.Add(ChartType.Bar.ToString)
            ti.DropDown.Items.Add(ChartType.XYPlot.ToString)
            ti.DropDown.Items.Add(ChartType.Pie.ToString)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub populateLegends()
        LegendsToolStripButton.Checked = _dsc.ShowLegends
    End Sub

    Private Sub Chart_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chart.DoubleClick
        Try

            ' Re-renders from _dsc without marking the chart changed.
            _dsc.Render(Chart)

        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

#End Region

#Region "File IO"
    Private Sub SaveChart()
        Try

            ' If Persist throws, HasChanges stays True, which is how the Closing handler tells the
            ' save did not work.
            _dsc.Persist()
            HasChanges = False
            ExecuteToolStripButton.Enabled = True

        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

    Private Sub saveImage()

        Try
            ' Order must match the filter entries below, because FilterIndex is one-based: picking
            ' the third entry, GIF, gives FilterIndex 3 and imageFormats(2), which is Gif.
            Dim imageFormats() As Imaging.ImageFormat = New System.Drawing.Imaging.ImageFormat() {Drawing.Imaging.ImageFormat.Jpeg, _
                                                                                         Drawing.Imaging.ImageFormat.Png, _
                                                                                         Drawing.Imaging.ImageFormat.Gif, _
                                                                                         Drawing.Imaging.ImageFormat.Bmp, _
                                                                                         Drawing.Imaging.ImageFormat.Tiff, _
                                                                                         Drawing.Imaging.ImageFormat.Exif, _
                                                                                         Drawing.Imaging.ImageFormat.Wmf, _
                                                                                         Drawing.Imaging.ImageFormat.Emf}
            Dim types As System.Text.StringBuilder = New System.Text.StringBuilder

            types.AppendFormat("{0} (*.{1})|*.{1}|", "Jpeg", "jpg")
            types.AppendFormat("{0} (*.{1})|*.{1}|", "Portable Network Graphics", "png")
            types.AppendFormat("{0} (*.{1})|*.{1}|", "GIF", "gif")
            types.AppendFormat("{0} (*.{1})|*.{1}|", "Bitmap", "bmp")
            types.AppendFormat("{0} (*.{1})|*.{1}|", "Tiff", "tiff")
            types.AppendFormat("{0} (*.{1})|*.{1}|", "Exchangeable Image File", "exif")
            types.AppendFormat("{0} (*.{1})|*.{1}|", "Windows metafile", "wmf")
            ' Filters are description and pattern pairs separated by bars, so the last pair takes
            ' no trailing bar.
            types.AppendFormat("{0} (*.{1})|*.{1}", "Enhanced Windows metafile", "emf")

            SaveImageFileDialog.Filter = types.ToString

            If SaveImageFileDialog.ShowDialog = DialogResult.OK Then
                Chart.SaveImage(SaveImageFileDialog.FileName, imageFormats(SaveImageFileDialog.FilterIndex - 1))
            End If

        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Deletion"

    Private Sub deleteDataSourceHandler(ByVal tn As TreeNode)
        ' Level-0 nodes carry a source control whose DataSource handle names the source to remove.
        Dim dsush As RepositoryObjectHandle = CType(tn.Tag, DataSeriesSourceUserControl).DataSource
        deleteDataSource(dsush)
        tn.Remove()
    End Sub

    Private Sub deleteDataSource(ByVal hand As RepositoryObjectHandle)
        Try

            ' Only the model and the chart are updated; the caller removes the tree node itself
            ' rather than rebuilding the tree.
            _dsc.DeleteDataSource(hand)
            ChartChanged()
            RedrawChart()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub deleteSerieshandler(ByVal tn As TreeNode)
        Try

            Dim dsuc As DataSeriesUserControl = CType(tn.Tag, DataSeriesUserControl)
            Dim ds As DataSeries = dsuc.Series
            ' The series is removed from the model, the tree and the panel, and its control is
            ' disposed here because, once its node is gone, populateSourcesAndSeries would no
            ' longer reach it.
            _dsc.Series.Remove(ds)
            ChartChanged()
            tn.Remove()
            DataSeriesPanel.Controls.Remove(dsuc)
            dsuc.Dispose()
            RedrawChart()

        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "ToolStrip Naming"

    ''' <summary>
    ''' Event form used by the description tool strip item.
    ''' </summary>
    Private Sub descriptionChanged(ByVal sender As Object, ByVal e As RepositoryObjectDescriptionChangeEventArgs)
        descriptionChanged()

    End Sub

    Private Sub descriptionChanged()
        Try

            Text = _dsc.Description
            ' Reading PropertiesForm here creates the properties window if it does not yet exist.
            PropertiesForm.Text = Text & " Properties"
            ChartChanged()
            RedrawChart()

        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Receiving Dropped Data"
    ''' <summary>
    ''' Chart and tree share this drop target; only data holding a handle collection is accepted, as
    ''' a copy.
    ''' </summary>
    Private Sub Chart_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Chart.DragEnter, ChartTreeView.DragEnter
        Try

            If e.Data.GetDataPresent(GetType(RepositoryObjectHandleCollection)) Then
                e.Effect = DragDropEffects.Copy
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub Chart_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Chart.DragDrop, ChartTreeView.DragDrop
        Try
            Dim hands As RepositoryObjectHandleCollection = DragDropHelper.GetRepositoryObjectHandleCollection(e.Data)
            ' Each dropped handle is added to the chart's data objects and passed to AddDataSeries
            ' to make a series from it.
            _dsc.DataObjectHandles.Add(hands)
            For Each hand As RepositoryObjectHandle In hands
                _dsc.AddDataSeries(hand)
            Next
            Me.Refresh()
        Catch ex As Exception
            TraceLog.Log(ex)
        Finally
            ' In Finally so the chart counts as changed even when the drop failed after some
            ' series were added.
            ChartChanged()
        End Try
    End Sub

#End Region

#Region "Creating Selection Zones"

    ''' <summary>
    ''' Press position of the current drag, or Nothing when a modifier key was held at press, which
    ''' stops zone drawing for that drag.
    ''' </summary>
    Private _mouseDown As MouseEventArgs
    Private _mouseMove As MouseEventArgs
    Private _mouseUp As New MouseEventArgs(Windows.Forms.MouseButtons.None, 0, 0, 0, 0)


    Private Sub Chart_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Chart.MouseDown
        If Control.ModifierKeys = Keys.None Then
            _mouseDown = e
        Else
            _mouseDown = Nothing
        End If
    End Sub

    Private Sub Chart_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Chart.MouseMove
        ' Only left-button drags redraw the zone while moving, so the zone follows the pointer.
        If e.Button <> Windows.Forms.MouseButtons.Left Then
            Exit Sub
        End If
        If _mouseDown IsNot Nothing AndAlso Control.ModifierKeys = Keys.None Then
            ChartCreateAlarmZone(_mouseDown, e)
        End If
    End Sub

    Private Sub Chart_Mouseup(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Chart.MouseUp
        _mouseUp = e
        ' The release position draws the final zone; with no recorded press nothing is drawn.
        ChartCreateAlarmZone(_mouseDown, e)
    End Sub

    ' Adds a single alarm zone to the chart
    Private Sub ChartCreateAlarmZone(ByVal mouseDown As MouseEventArgs, ByVal mousePos As MouseEventArgs)
        Try
            If mouseDown Is Nothing OrElse mousePos Is Nothing Then
                Exit Sub
            End If

            ' Movements within 10 pixels are ignored so a click draws no zone: pressing at (0,0)
            ' and releasing at (6,8) gives 10 and no zone, while (9,9) gives about 12.7, rounded
            ' to 13, which draws one.
            Dim dist As Integer = CInt(System.Math.Sqrt((mouseDown.X - mousePos.X) ^ 2 + (mouseDown.Y - mousePos.Y) ^ 2))
            If dist > 10 Then

                Dim pt As New Point(mouseDown.X, mouseDown.Y)
                Dim pt2 As New Point(mousePos.X, mousePos.Y)

                Dim nearPoint As System.Single
                Dim lowerPoint As System.Single
                Dim farPoint As System.Single
                Dim upperPoint As System.Single
                ' Both corners go from pixels to data coordinates through the first chart group;
                ' if either conversion returns False, the existing zone is kept.
                If Chart.ChartGroups(0).CoordToDataCoord(pt.X, pt.Y, nearPoint, lowerPoint) AndAlso _
                    Chart.ChartGroups(0).CoordToDataCoord(pt2.X, pt2.Y, farPoint, upperPoint) Then
                    ' Clearing first keeps exactly one zone, which SendIRowSelectedToEditor reads
                    ' as AlarmZones(0).
                    Chart.ChartArea.PlotArea.AlarmZones.Clear()
                    Dim a As AlarmZone = Chart.ChartArea.PlotArea.AlarmZones.AddNewZone
                    ' Min and Max normalise the corners, so dragging in any direction gives the
                    ' same rectangle; lower and upper come from the y coordinates, near and far
                    ' from the x coordinates.
                    a.LowerExtent = CDbl(System.Math.Min(lowerPoint, upperPoint))
                    a.UpperExtent = CDbl(System.Math.Max(lowerPoint, upperPoint))
                    a.NearExtent = CDbl(System.Math.Min(nearPoint, farPoint))
                    a.FarExtent = CDbl(System.Math.Max(nearPoint, farPoint))
                    a.Visible = True
                    a.Shape = AlarmZoneShapeEnum.Rectangle
                    a.BackColor = Color.FromKnownColor(KnownColor.ControlLightLight)
                End If
            End If


        Catch ex As Exception
        End Try
    End Sub

    Private Sub CancelZoomPanMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelZoomPanMenuItem.Click
        Try
            ' Restores the control's default interaction settings, then Refresh rebuilds and
            ' re-renders.
            Chart.Interaction.IsDefault = True
            Refresh()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub Chart_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Chart.KeyDown
        Try

            If e.KeyCode = Keys.Space Then
                ToggleShowPropertiesForm()
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub ChartClearRegionMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChartClearRegionMenuItem.Click
        Try

            ' Afterwards the row selection commands have no zone to build a rule from until a new
            ' drag.
            Chart.ChartArea.PlotArea.AlarmZones.Clear()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub ChartSelectRowsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChartSelectRowsMenuItem.Click
        Try
            ' Each series highlights its rows inside the zone in the editor of that series' own
            ' source.
            For Each series As DataSeries In _dsc.Series
                SendIRowSelectedToEditor(series)
            Next

        Catch ex As Exception

        End Try
    End Sub

    ' The source of the selections is the area of the chart that falls within the selection zone.
    ' A detail dataview is made and the rows in it are selected in the source on screen.
    Private Sub SendIRowSelectedToEditor(ByVal series As DataSeries)
        Try

            ' An editor already open on the series' source is reused and shown; otherwise the
            ' default editor is opened. With neither, or with one that offers no row highlighting,
            ' nothing is selected.
            Dim e As IHighlightRowsProvider = EditorFormFactory.OpenFormsFindAndShowCurrentEditor(_dsc.Repository, series.SourceIdentifier)
            If e Is Nothing Then
                e = EditorFormFactory.OpenDefaultEditor(_dsc.Repository, series.SourceIdentifier)
            End If
            If e Is Nothing Then
                Exit Sub
            End If

            Dim r As IHighlightRows = e.IHighlightRows
            If r Is Nothing Then
                Exit Sub
            End If

            Dim rows As List(Of DataRow)
            Dim table As DataTable = _dsc.DataObjectResults(series.SourceIdentifier).Result
            ' The rule built from the zone and the series filters the source's result table, and
            ' the rows left in the view are mapped back to their positions in that table.
            Dim dv As DataView = _dsc.BuildRule(Chart, Chart.ChartArea.PlotArea.AlarmZones(0), series).DataView(table)
            rows = DataViewHelper.Rows(dv)
            RowHighlightManager.Highlight(Me, _
                New RowHighlightManagerArgs( _
                    series.SourceIdentifier.Identifier _
                    , DatasetHelper.FindRowIndices(table, rows) _
                    , False _
                ) _
            )

        Catch ex As Exception
        End Try

    End Sub
#End Region

#Region "Form Window Commands"
    Private Sub ShowPropertiesMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowPropertiesMenuItem.Click
        Me.ToggleShowPropertiesForm()
    End Sub

    Private Sub ToggleShowPropertiesForm()
        ' Inverts the menu check mark, which ShowPropertiesForm keeps equal to the window's
        ' visibility.
        Me.ShowPropertiesForm(Not ShowPropertiesMenuItem.Checked)
    End Sub
#End Region

#Region "Form Memento"
    Public Property State() As SetMemento Implements IVisualPropertyMemento.State
        Get
            ' The properties rectangle is the one captured at closing, so before any close it is
            ' Nothing.
            Dim m As New DataSetChartFormMemento(Me, PropertiesFormMememto, _dsc.Identifier)
            Return m
        End Get
        Set(ByVal Value As SetMemento)
            ' Restores this form first, then the properties window's rectangle when the memento
            ' holds one; that step creates the properties window if needed.
            Dim DataSetFormMemento As DataSetChartFormMemento = CType(Value, DataSetChartFormMemento)
            DataSetFormMemento.SetState(Me)

            ' Just UI
            Dim PropertiesFormMemento As ControlVisualPropertyMemento = DataSetFormMemento.PropertiesFormMemento
            If PropertiesFormMemento IsNot Nothing Then
                PropertiesFormMemento.SetState(PropertiesForm)
            End If
        End Set
    End Property


    Public Event StateChanging As IVisualPropertyMemento.StateChangingEventHandler Implements IVisualPropertyMemento.StateChanging

#End Region

#Region "Chart Tree View and Selection"
    Private Sub ChartTreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ChartTreeView.AfterSelect
        Try

            Dim tn As TreeNode = Me.ChartTreeView.SelectedNode
            ' Each node's Tag holds the editor control for its source or series. Clear only
            ' detaches the previous control, since its tree node still holds it until the tree is
            ' rebuilt.
            Dim c As Control = TryCast(tn.Tag, Control)
            DataSeriesPanel.Controls.Clear()
            c.Dock = DockStyle.Fill
            DataSeriesPanel.Controls.Add(c)

        Catch ex As Exception
        End Try

    End Sub

    Private Sub ChartTreeView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ChartTreeView.KeyDown
        Try

            If e.KeyCode = Keys.Delete Then
                deleteCurrentTreenode()
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub deleteCurrentTreenode()
        Try

            Dim tn As TreeNode = Me.ChartTreeView.SelectedNode
            ' Found before the node is removed, while its neighbours can still be reached from it.
            Dim newNode As TreeNode = TreeViewHelper.FindNextNodeIfDeleted(tn)
            If tn Is Nothing Then Exit Sub
            ' Level-0 nodes are data sources and level-1 nodes their series, as built by
            ' populateSourcesAndSeries.
            If tn.Level = 0 Then
                deleteDataSourceHandler(tn)
            ElseIf tn.Level = 1 Then
                deleteSerieshandler(tn)
            End If
            Me.ChartTreeView.SelectedNode = newNode

        Catch ex As Exception

        End Try
    End Sub
    Private Sub populateSourcesAndSeries()
        Try

            ChartTreeView.BeginUpdate()
            ' The replaced nodes' editors are disposed here, as nothing else holds them.
            For Each tn As TreeNode In ChartTreeView.Nodes
                ' Series controls hang off child nodes and source controls off top-level nodes, so
                ' both levels are disposed.
                For Each sn As TreeNode In tn.Nodes
                    CType(sn.Tag, Control).Dispose()
                Next
                CType(tn.Tag, Control).Dispose()
            Next
            ChartTreeView.Nodes.Clear()
            ' Keyed by source identifier, so a source whose handle appears more than once gets a
            ' single node, named from the first such handle.
            Dim hash As New Hashtable

            For Each h As RepositoryObjectHandle In _dsc.DataObjectHandles
                If Not hash.ContainsKey(h.Identifier) Then
                    Dim duc As New DataSeriesSourceUserControl(_dsc, h)
                    hash.Add(h.Identifier, duc)
                    AddHandler duc.ShowHighlightedRows, AddressOf SendIRowSelectedToEditor
                    AddHandler duc.AddSeries, AddressOf addSeriesHandler

                    Dim tn As TreeNode = TreeViewHelper.CreateTreeNode(h.Description, duc, TreeViewItem.DataSeriesTreeNode)
                    ChartTreeView.Nodes.Add(tn)
                    ' Each series is placed under the source whose identifier matches its
                    ' SourceIdentifier; a series with no matching source gets no node.
                    For Each ds As DataSeries In _dsc.Series
                        If ds.SourceIdentifier.Identifier = h.Identifier Then
                            Me.populateSeries(tn, ds)
                        End If
                    Next
                End If
            Next

            If ChartTreeView.Nodes.Count > 0 Then
                ' Selecting the first source shows its control in the panel through AfterSelect.
                ChartTreeView.SelectedNode = ChartTreeView.Nodes.Item(0)
            End If

        Catch ex As Exception
        Finally
            ChartTreeView.EndUpdate()
            ' In Finally so painting resumes and the tree expands even if building it failed
            ' partway.
            ChartTreeView.ExpandAll()
        End Try
    End Sub

    ''' <summary>
    ''' Raised by a series control after an edit; marks the chart changed and redraws without
    ''' rebuilding the tree.
    ''' </summary>
    Private Sub AfterChartPropertyChangeHandler(ByVal sender As Object)
        ChartChanged()
        RedrawChart()
    End Sub

    Private Sub populateSeries(ByVal parentTn As TreeNode, ByVal ds As DataSeries)

        Try

            ' The control gets the series and the data object that _dsc returns for the series'
            ' source identifier.
            Dim duc As New DataSeriesUserControl(ds, _dsc(ds.SourceIdentifier))
            AddHandler duc.ShowHighlightedRows, AddressOf SendIRowSelectedToEditor
            AddHandler duc.AfterChange, AddressOf AfterChartPropertyChangeHandler
            Dim tnSeries As TreeNode = TreeViewHelper.CreateTreeNode(ds.Description, duc, TreeViewItem.SeriesTreeNode)
            duc.TreeNode = tnSeries
            parentTn.Nodes.Add(tnSeries)

        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "ToolStrip"
    Private Sub SaveToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripButton.Click
        Me.SaveChart()
    End Sub

    Private Sub RenderToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenderToolStripButton.Click
        Me.saveImage()
    End Sub

    Private Sub DeleteToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.deleteCurrentTreenode()
    End Sub

    Private Sub ChartTypeToolStripDropDownButton_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ChartTypeToolStripDropDownButton.DropDownItemClicked
        Try

            ' Parses the clicked item's text back to the enum; choosing the current type leaves
            ' the chart unchanged.
            Dim ct As ChartType = CType([Enum].Parse(GetType(ChartType), e.ClickedItem.Text), ChartType)
            If _dsc.ChartType <> ct Then
                _dsc.ChartType = ct
                Me.ChartChanged()
                Me.RedrawChart()
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub LegendsToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LegendsToolStripButton.Click
        Try

            ' Acts only when the button's check state differs from the chart's flag.
            If _dsc.ShowLegends <> LegendsToolStripButton.Checked Then
                _dsc.ShowLegends = LegendsToolStripButton.Checked
                Me.ChartChanged()
                Me.RedrawChart()
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub ChartColoursToolStripDropDownButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Try
            ' Applies the colour scheme named by the clicked item to the control only; _dsc is not
            ' changed and ChartChanged is not called.
            Chart.ColorGeneration = DirectCast([Enum].Parse(GetType(ColorGeneration), e.ClickedItem.Text), ColorGeneration)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ExecuteToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteToolStripButton.Click
        Try

            ' The chart object itself is wrapped as the single handle passed to the mapping form.
            Dim hands As New RepositoryObjectHandleCollection(Me._dsc)


            Dim mf As New RepositoryObjectMappingForm(_dsc.Repository, hands, False)
            ' The mapping form joins the MDI parent of this form's parent form.
            mf.MdiParent = Me.ParentForm.MdiParent
            mf.Show()

        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
