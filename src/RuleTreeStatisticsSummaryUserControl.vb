' Shows the aggregate statistics of one rule, or of a whole rule tree when no rule is given, along
' with an editable description and an export-rows checkbox. calculateAggregates evaluates each
' aggregate against the rule's data view or the full data table, keeping the results in
' AggregateValues and a tab-separated text copy for the clipboard. aggregateTextSize then formats
' those results into AggregateStrings and column widths, which the double-buffered painting reads
' by index. So sizing must follow calculation, and painting must follow sizing. Menu actions
' mostly raise events carrying the rule for a host to act on, and swallow any exception a handler
' throws.
Option Strict On
Option Explicit On

Imports System.Text

Public Class RuleTreeStatisticsSummaryUserControl
    Implements IRuleTreeRuleEditor

    Private RuleTree As RuleTree
    ''' <summary>
    ''' Nothing when the control was built from a tree; that null selects tree-level behaviour in
    ''' every property and handler below.
    ''' </summary>
    Private Rule As RuleTreeRule

    Private RuleTreeDataViews As RuleTreeDataViewController

    ''' <summary>
    ''' The description and checkbox handlers act only while this is True. populateForm holds it
    ''' False while it writes the controls, so its own writes are not pushed back into the model.
    ''' </summary>
    Private _populating As Boolean

    ''' <summary>
    ''' One "label&lt;tab&gt;value&lt;CRLF&gt;" line per aggregate, rebuilt on every calculation and
    ''' placed on the clipboard by CopySubTree.
    ''' </summary>
    Private ClipboardCsv As String

    ''' <summary>
    ''' Holds one entry per aggregate in DataAggregates order: either the computed result or a
    ''' FailedAggregateValue. Painting and sizing index it in step with DataAggregates.
    ''' </summary>
    Private AggregateValues As New ArrayList

    ' Creation methodology

    Public Sub New(ByVal rtr As RuleTreeRule, ByVal rtdvc As RuleTreeDataViewController)
        MyBase.New()
        InitializeComponent()

        Rule = rtr
        Me.RuleTree = rtr.RuleTree
        RuleTreeDataViews = rtdvc
        ' Must run before sizing, because GetPreferredSize reaches aggregateTextSize, which reads
        ' AggregateValues by index.
        calculateAggregates()
        Me.Size = GetPreferredSize(Drawing.Size.Empty)
    End Sub

    ''' <summary>
    ''' Tree-level constructor: Rule stays Nothing, so aggregates run over the whole data table and
    ''' rule-only actions are hidden or disabled.
    ''' </summary>
    Public Sub New(ByVal rt As RuleTree, ByVal rtdvc As RuleTreeDataViewController)
        MyBase.New()
        InitializeComponent()
        Me.RuleTree = rt
        RuleTreeDataViews = rtdvc
        calculateAggregates()
        Me.Size = GetPreferredSize(Drawing.Size.Empty)
    End Sub

    Private ReadOnly Property DataAggregates() As RuleTreeDataAggregateCollection
        Get
            ' Aggregates come from the rule when there is one, otherwise from the tree.
            If Rule IsNot Nothing Then
                Return Rule.DataAggregates
            Else
                Return RuleTree.DataAggregates
            End If
        End Get
    End Property

    Private Sub RuleTreeStatisticsSummaryUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The handler is attached only at Load, so the Size assignments in the constructors do not
        ' trigger a repaint before the control is shown.
        AddHandler Resize, AddressOf RuleTreeStatisticsSummaryUserControl_Resize
        populateForm()
    End Sub

    Private Sub RefreshToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshToolStripMenuItem.Click
        ' Full recalc and resize of control.  Might shrink onself.
        FullRefresh(True)
    End Sub

    Public Overrides Sub Refresh()
        ' Full recalc of control, and won't shrink by itself (IRuleTreeRuleEditor interface)
        FullRefresh(False)
    End Sub

    ''' <summary>
    ''' Recalculates first so that sizing measures fresh values, then sizes, then repopulates, which
    ''' also repaints the aggregates at the new size.
    ''' </summary>
    Private Sub FullRefresh(ByVal allowShrink As Boolean)
        MyBase.Refresh()
        calculateAggregates()
        ' The menu refresh may shrink the control; the interface Refresh only grows it, because
        ' GetPreferredSize clamps negative deltas to zero.
        Me.Size = If(allowShrink, GetGrowOrShrinkPreferredSize(), GetPreferredSize(Drawing.Size.Empty))
        populateForm()
    End Sub

    Private Sub populateForm()
        Try
            _populating = False

            EditRuleToolStripMenuItem.Visible = (Rule IsNot Nothing)

            DescTextBox.Text = Description

            If Rule Is Nothing Then
                ' A tree has no export flag, so the box is only disabled and its checked state is
                ' left unchanged.
                ExportCheckBox.Enabled = False
            Else
                ExportCheckBox.Checked = Rule.ExportRows
            End If

            ' Paints directly through a panel graphics object; any exception during population is
            ' discarded.
            paintAggregates()
        Catch ex As Exception
            ' ignore
        Finally
            _populating = True
        End Try
    End Sub

    ''' <summary>
    ''' Reads and writes the rule's description when a rule is set, otherwise the tree's.
    ''' </summary>
    Private Property Description() As String
        Get
            If Rule IsNot Nothing Then
                Return Rule.Description
            Else
                Return RuleTree.Description
            End If
        End Get
        Set(ByVal Value As String)
            If Rule Is Nothing Then
                Me.RuleTree.Description = Value
            Else
                Rule.Description = Value
            End If
        End Set
    End Property

    Private Sub calculateAggregates()
        AggregateValues.Clear()
        ' use datatable to generate CSV for copy purposes
        Dim dt As New DataTable
        Dim AttributeColumn As DataColumn = dt.Columns.Add("Attribute", GetType(String))
        Dim ValueColumn As DataColumn = dt.Columns.Add("Value", GetType(String))
        Dim csvStringBuilder As New StringBuilder
        For Each rtda As RuleTreeDataAggregate In DataAggregates
            Dim LabelText As String = rtda.ToString
            Dim resp As Object
            Try
                ' A tree-level control evaluates over the entire data table; a rule evaluates only
                ' over its own data view from the controller.
                resp = If(Rule Is Nothing, rtda.Calculate(RuleTreeDataViews.DataTable), rtda.Calculate(RuleTreeDataViews.GetDataView(Rule)))
            Catch ex As Exception
                ' A failing aggregate does not stop the loop; its slot shows "n/a" both on screen
                ' and in the clipboard text.
                resp = New FailedAggregateValue()
            End Try
            AggregateValues.Add(resp)
            dt.Rows.Add(LabelText, resp)
            csvStringBuilder.Append(LabelText)
            csvStringBuilder.Append(vbTab)
            csvStringBuilder.Append(resp)
            csvStringBuilder.Append(vbCrLf)
        Next
        ClipboardCsv = csvStringBuilder.ToString
        dt.AcceptChanges()
    End Sub

    ''' <summary>
    ''' proposedSize is ignored. The result is the current size grown by however much the
    ''' description or aggregate text overflows. For example, aggregate text 138x55 in a 120x60
    ''' panel gives deltaWidth 18 and deltaHeight -5, which is clamped to 0.
    ''' </summary>
    Public Overrides Function GetPreferredSize(ByVal proposedSize As Size) As Size
        ' overriden to return something other than the proprosed size depending on the size of the textboxes in the main list and description

        ' If the textboxes aren't currently showing all their text, then return a larger
        ' control that will make them

        Dim ourDefault As Drawing.Size = textBoxSizeDelta(DescTextBox)
        Dim deltaWidth As Integer = ourDefault.Width
        Dim aggSize As Drawing.Size = aggregateTextSize()
        Dim deltaHeight As Integer = aggSize.Height - AggPanel.ClientRectangle.Height
        deltaWidth = Math.Max(deltaWidth, aggSize.Width - AggPanel.ClientRectangle.Width)

        ' Clamping means this method never returns a size smaller than the current one.
        If deltaWidth < 0 Then deltaWidth = 0
        If deltaHeight < 0 Then deltaHeight = 0

        Return New Size(Size.Width + deltaWidth, Size.Height + deltaHeight)
    End Function

    ''' <summary>
    ''' Same measurement as GetPreferredSize but without clamping, so surplus space gives negative
    ''' deltas and the control shrinks to fit.
    ''' </summary>
    Private Function GetGrowOrShrinkPreferredSize() As Drawing.Size
        ' If the textboxes aren't currently showing all their text, then return a larger
        ' control that will make them

        ' If the textboxes are all empty, then return a smaller control.

        Dim ourDefault As Drawing.Size = textBoxSizeDelta(DescTextBox)
        Dim deltaWidth As Integer = ourDefault.Width
        Dim aggSize As Drawing.Size = aggregateTextSize()
        Dim deltaHeight As Integer = aggSize.Height - AggPanel.ClientRectangle.Height
        deltaWidth = Math.Max(deltaWidth, aggSize.Width - AggPanel.ClientRectangle.Width)

        Return New Size(Size.Width + deltaWidth, Size.Height + deltaHeight)
    End Function

    Private Function textBoxSizeDelta(ByVal tb As TextBox) As Drawing.Size
        ' Positive components mean the description text, measured on one line, is wider or taller
        ' than the box's client area.
        Return Drawing.Size.Subtract(TextRenderer.MeasureText(Description, tb.Font), tb.ClientSize)
    End Function

    Private Sub DescTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescTextBox.TextChanged
        ' Ignores changes made while populateForm is writing the controls.
        If Not _populating Then Return
        If Description <> DescTextBox.Text Then
            Description = DescTextBox.Text
        End If
    End Sub

    Public Event Changed(ByVal sender As Object, ByVal e As RuleTreeRuleEditorChangedArgs) Implements IRuleTreeRuleEditor.Changed

    Private Sub ExportCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportCheckBox.CheckedChanged
        If Not _populating Then Return
        ' Only a rule has an export flag, and Changed is raised only when the value actually
        ' differs.
        If Rule IsNot Nothing AndAlso Rule.ExportRows <> ExportCheckBox.Checked Then
            Rule.ExportRows = ExportCheckBox.Checked
            RaiseEvent Changed(Me, New RuleTreeRuleEditorChangedArgs(Rule, True))
        End If
    End Sub

    Public Event ShowDataRequested(ByVal sender As Object, ByVal rule As RuleTreeRule)

    Private Sub ShowDataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowDataToolStripMenuItem.Click
        ShowData()
    End Sub

    Private Sub AggPanel_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles AggPanel.DoubleClick
        ' potentially don't do this for the list of parameters :(
        ShowData()
    End Sub

    ''' <summary>
    ''' Rule is Nothing for a tree-level control, so subscribers must accept a null rule.
    ''' </summary>
    Private Sub ShowData()
        Try
            RaiseEvent ShowDataRequested(Me, Rule)
        Catch ex As Exception

        End Try
    End Sub

    Public Event EditAggregatesRequested(ByVal sender As Object, ByVal rule As RuleTreeRule)

    Private Sub EditAggregatesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAggregatesToolStripMenuItem.Click
        Try
            RaiseEvent EditAggregatesRequested(Me, Rule)
        Catch ex As Exception

        End Try
    End Sub

    Public Event EditRuleRequested(ByVal sender As Object, ByVal rule As RuleTreeRule)

    Private Sub EditRuleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditRuleToolStripMenuItem.Click
        Try
            RaiseEvent EditRuleRequested(Me, Rule)
        Catch ex As Exception

        End Try
    End Sub

    Public Event EditRuleRulesRequested(ByVal sender As Object, ByVal rule As RuleTreeRule)

    Private Sub EditSubRulesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditSubRulesToolStripMenuItem.Click
        Try
            RaiseEvent EditRuleRulesRequested(Me, Rule)
        Catch ex As Exception

        End Try
    End Sub

    Public Event AddRuleConditionRequested(ByVal sender As Object, ByVal rule As RuleTreeRule)

    Private Sub AddSubRuleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSubRuleToolStripMenuItem.Click
        Try
            RaiseEvent AddRuleConditionRequested(Me, Rule)
        Catch ex As Exception
        End Try
    End Sub

    Public Event AddElseRuleRequested(ByVal sender As Object, ByVal rule As RuleTreeRule)

    Private Sub AddElseSubRuleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddElseSubRuleToolStripMenuItem.Click
        Try
            RaiseEvent AddElseRuleRequested(Me, Rule)
        Catch ex As Exception

        End Try
    End Sub

    Public Event AddSeparatorRuleRequested(ByVal sender As Object, ByVal rule As RuleTreeRule)

    Private Sub AddSeparatorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSeparatorToolStripMenuItem.Click
        Try
            RaiseEvent AddSeparatorRuleRequested(Me, Rule)
        Catch ex As Exception

        End Try
    End Sub

    Public Event DeleteRuleRequested(ByVal sender As Object, ByVal rule As RuleTreeRule)

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteRule()
    End Sub

    Private Sub DeleteRule()
        Try
            RaiseEvent DeleteRuleRequested(Me, Rule)
        Catch ex As Exception

        End Try
    End Sub

    Public Event ClipboardCopyRequested(ByVal sender As Object, ByVal rule As RuleTreeRule)
    Public Event ClipboardPasteRequested(ByVal sender As Object, ByVal rule As RuleTreeRule)

    Private Sub EditCutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditCutToolStripMenuItem.Click
        ' Cut is a copy followed by a delete request. If copying fails silently, the delete
        ' request is still raised.
        Try
            CopySubTree()
            DeleteRule()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub EditCopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditCopyToolStripMenuItem.Click
        Try
            CopySubTree()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub EditPasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditPasteToolStripMenuItem.Click
        Try
            RaiseEvent ClipboardPasteRequested(Me, Rule)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CopySubTree()
        Try
            ' The clipboard gets the tab-separated aggregate text as plain string data.
            Dim dataObject As New DataObject

            ' creste CSV data and store in clipboard under generic text format
            dataObject.SetData(DataFormats.StringFormat, ClipboardCsv)

            ' create representation of object for serialization that allows cross-instance paste
            Dim myObject As Object = If((Rule Is Nothing), CType(RuleTree, Object), CType(Rule, Object))

            ' wrap our data object
            ' N.B. don't really need to pass any data so pointless passing the dataobject here
            Dim dataObjectBox As New DataObjectContainer(myObject, dataObject)

            ' and store in clipboard
            Clipboard.SetDataObject(dataObject, False)
        Catch ex As Exception

        End Try


        Try
            ' Raised separately and after the clipboard write, so a host can add its own copy of
            ' the rule even if the clipboard step failed.
            RaiseEvent ClipboardCopyRequested(Me, Rule)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub PasteSubTree()
    End Sub

    ''' <summary>
    ''' ToString gives "n/a". IsNumeric is False for it, so it is drawn left-justified, and
    ''' aggregateTextSize never formats it.
    ''' </summary>
    Private Class FailedAggregateValue
        ' a unique value to post into aggregates instead of raising an event for aggregates that raise exceptions
        ' during evaluation
        Public Overrides Function ToString() As String
            Return "n/a"
        End Function
    End Class

    ''' <summary>
    ''' Pixel gap above each row and after each column, also used as the edge padding in the size
    ''' calculation.
    ''' </summary>
    Private AggregateBorderSize As Integer = 4

    Private Sub RuleTreeStatisticsSummaryUserControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        ' If the textboxes aren't currently showing all their text, then return a larger
        ' control that will make them
        paintAggregates()
    End Sub

    Private Sub paintAggregates()
        Using panelGraphics As Drawing.Graphics = AggPanel.CreateGraphics()
            paintAggregates(panelGraphics, AggPanel.Size)
        End Using
    End Sub

    Private Sub AggPanel_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles AggPanel.Paint
        paintAggregates(e.Graphics, AggPanel.Size)
    End Sub

    Private Sub paintAggregates(ByVal g As Drawing.Graphics, S As Drawing.Size)
        ' we create a tmporary in-memory image and draw into that.  
        ' This avoids some flackering problems when resizing that we
        ' used to have, which I'm guessing were due to complex
        ' overlays from exceptions in the drawing code.
        Dim destImage As Drawing.Bitmap = Nothing
        Try
            ' Drawing goes to an off-screen bitmap of the panel's size, which is then copied in
            ' one step onto the real surface.
            destImage = New Drawing.Bitmap(S.Width, S.Height, g)
            Using hiddenGraphics As Drawing.Graphics = Drawing.Graphics.FromImage(destImage)
                paintHiddenAggregates(hiddenGraphics)
            End Using
            g.DrawImageUnscaled(destImage, 0, 0)
        Catch ex As Exception
            ' ignore
        Finally
            ' The bitmap is disposed even when drawing fails.
            If destImage IsNot Nothing Then destImage.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Both fields are filled by aggregateTextSize: attribute and value column widths, and the
    ''' formatted value for each aggregate.
    ''' </summary>
    Private ColumnsWidths(1) As Integer
    Private AggregateStrings As New Specialized.StringCollection()

    Private Sub paintHiddenAggregates(ByVal g As Drawing.Graphics)
        ' Set up default formattings
        Try
            ' Static locals are created once per control instance, on first paint, and reused
            ' afterwards.
            Static LeftJustify As Drawing.StringFormat
            Static RightJustify As Drawing.StringFormat

            If LeftJustify Is Nothing Then
                LeftJustify = CType(Drawing.StringFormat.GenericTypographic.Clone, Drawing.StringFormat)
                LeftJustify.Trimming = Drawing.StringTrimming.EllipsisCharacter
                ' Without LineLimit: Mono lays out no line in a cell only Font.Height high.
                LeftJustify.FormatFlags = LeftJustify.FormatFlags And Not Drawing.StringFormatFlags.LineLimit

                RightJustify = CType(LeftJustify.Clone, Drawing.StringFormat)
                RightJustify.Alignment = Drawing.StringAlignment.Far
                RightJustify.Trimming = Drawing.StringTrimming.EllipsisCharacter
            End If

            ' Set up default brushes
            Static Labelbrush As Drawing.Brush = Drawing.Brushes.Black
            ' Captures the panel's BackColor at first paint; later colour changes are not picked
            ' up by this brush.
            Static BackColorBrush As New Drawing.SolidBrush(AggPanel.BackColor)

            Dim lineHeight As Integer = Font.Height()
            ' Erase the entire background with the background brush
            g.FillRectangle(BackColorBrush, 0, 0, AggPanel.Width, AggPanel.Height)

            Dim yPos As Integer = 0
            ' Each row starts one border below the previous row's text. With Font.Height 13, row 0
            ' is at y=4, row 1 at y=21, and row 2 at y=38.
            For i As Integer = 0 To DataAggregates.Count - 1
                ' roof for each line = yPos-5
                Dim xPos As Integer = 0
                yPos += AggregateBorderSize
                Dim aggs As RuleTreeDataAggregate = Me.DataAggregates(i)
                Dim LabelText As String = aggs.ToString
                g.DrawString(LabelText, Font, Labelbrush, xPos, yPos)
                ' The value column starts just past the widest label, as measured by
                ' aggregateTextSize.
                xPos = ColumnsWidths(0) + AggregateBorderSize
                ' Numeric results are right-aligned; other results, including "n/a", are
                ' left-aligned.
                Dim AggregateHAlignment As Drawing.StringFormat = If(IsNumeric(AggregateValues(i)), RightJustify, LeftJustify)
                LabelText = Me.AggregateStrings(i)

                Dim aggregateCellWidth As Integer = AggPanel.ClientRectangle.Width - xPos - AggregateBorderSize
                ' A panel narrower than the label column leaves no room for the value, so the cell
                ' is skipped.
                If aggregateCellWidth >= 0 Then
                    Dim aggregateCellBounds As New Drawing.RectangleF(xPos, yPos, aggregateCellWidth, Font.Height)

                    Dim normalised As INormalisedRuleTreeDataAggregate = TryCast(aggs, INormalisedRuleTreeDataAggregate)

                    ' Normalised aggregates get a proportional bar behind their text; the value is
                    ' converted to Single for this.
                    If normalised IsNot Nothing AndAlso normalised.IsNormalised() Then
                        drawNormalisedValueBar(g, aggregateCellBounds, CSng(AggregateValues(i)))
                    End If


                    g.DrawString(LabelText, Font, Labelbrush, aggregateCellBounds, AggregateHAlignment)
                End If
                yPos += lineHeight
            Next
        Catch ex As Exception
            ' ignore exceptions.  Instead just don't draw the cell.  Looks better eventually
        End Try
    End Sub


    Private Sub drawNormalisedValueBar(ByVal g As Drawing.Graphics, ByVal cellBounds As Drawing.RectangleF, ByVal value As Single)
        ' Draws the value in a bar feashion using the columns foreground brush.
        Static backIndicatorBrush As New Drawing.SolidBrush(Drawing.Color.FromKnownColor(Drawing.KnownColor.GradientActiveCaption))
        Static foreIndicatorBrush As New Drawing.SolidBrush(Drawing.Color.FromKnownColor(Drawing.KnownColor.GradientInactiveCaption))
        Dim valueBarBounds As Drawing.RectangleF = cellBounds
        ' The bar width is the cell width scaled by the value. For example, 0.25 in a 200-pixel
        ' cell gives a 50-pixel bar over the full-cell background.
        valueBarBounds.Width = CType(valueBarBounds.Width * value, Single)
        Dim backIndicatorBounds As Drawing.RectangleF = cellBounds
        g.FillRectangle(foreIndicatorBrush, backIndicatorBounds)
        g.FillRectangle(backIndicatorBrush, valueBarBounds)
    End Sub

    Private Function aggregateTextSize() As Drawing.Size
        ' returns the largest size a piece of aggregate text could be
        ' used to grow gridTextBox if needed
        Dim aggCount As Integer = DataAggregates.Count
        ' With no aggregates the text size is empty, so only the description can grow the control.
        If aggCount = 0 Then Return Drawing.Size.Empty
        Dim attrWidth As Single
        Dim valueWidth As Single
        Dim f As Drawing.Font = Me.Font
        aggCount = DataAggregates.Count
        AggregateStrings.Clear()
        For i As Integer = 0 To aggCount - 1
            Dim rtda As RuleTreeDataAggregate = DataAggregates(i)
            attrWidth = Math.Max(attrWidth, TextRenderer.MeasureText(rtda.ToString, f).Width)
            Dim resp As Object = AggregateValues(i)

            ' Failed results and aggregates without a format string use ToString; otherwise the
            ' format string is applied to the raw value.
            Dim s As String = If(TypeOf resp Is FailedAggregateValue Or rtda.FormatString = "", resp.ToString, String.Format(rtda.FormatString, resp))
            AggregateStrings.Add(s)

            valueWidth = Math.Max(valueWidth, TextRenderer.MeasureText(s, f).Width)
        Next
        ' Height is one text line per row plus a border above each row and below the last. With 3
        ' rows and Font.Height 13: 39 + 4*4 = 55.
        Dim h As Integer = f.Height * aggCount
        h += AggregateBorderSize * (aggCount + 1)

        ' Written before painting reads ColumnsWidths(0) to place the value column.
        ColumnsWidths = New Integer() {CInt(attrWidth), CInt(valueWidth)}

        Return New Size(CInt(attrWidth + AggregateBorderSize + valueWidth + AggregateBorderSize), h)
    End Function


End Class
