' The contracts between hosted controls, their host forms and the views that highlight rows.

Public Interface IVisualPropertyMemento
    Property State() As SetMemento
    Event StateChanging(ByVal sender As Object, ByVal args As IVisualPropertyMementoChangeArgs)
End Interface

Public Interface IHighlightRows
    Sub ClearSelection()
    Sub NavigateToFirstSelection()
    Sub SelectRows(ByVal Identifier As String, ByVal indices() As Integer, ByVal retainSelection As Boolean)
End Interface

Public Interface IHighlightRowsProvider
    ReadOnly Property IHighlightRows() As IHighlightRows
End Interface

''' <summary>
''' Inheriting IHighlightRows means an implementer must also provide ClearSelection,
''' NavigateToFirstSelection and SelectRows, besides raising RowsSelected.
''' </summary>
Public Interface IRowSelected : Inherits IHighlightRows
    Event RowsSelected(ByVal sender As Object, ByVal e As RowSelectionEventArgs)
End Interface

Public Interface IUserControlHostClosing
    ''' <summary>
    ''' Since args is a CancelEventArgs, a handler can set args.Cancel to True to ask that the host
    ''' stay open.
    ''' </summary>
    Event HostClosing(ByVal sender As Object, ByVal args As System.ComponentModel.CancelEventArgs)
End Interface

Public Interface IUserControlHostOKCancel
    Event HostOKButtonClickClose(ByVal sender As Object, ByVal args As System.ComponentModel.CancelEventArgs)
    Event HostCancelButtonClickClose(ByVal sender As Object, ByVal args As System.ComponentModel.CancelEventArgs)
End Interface

Public Interface IToolStripSpringyItem
    ReadOnly Property Item() As ToolStripItem
    ReadOnly Property DefaultSize() As Size
End Interface

''' <summary>
''' With no explicit values, Bar is 0, XYPlot 1 and Pie 2.
''' </summary>
Public Enum ChartType
    Bar
    XYPlot
    Pie
End Enum

''' <summary>Image indexes of the chart form's tree.</summary>
Public Enum TreeViewItem
    DataSeriesTreeNode = 0
    ''' <summary>
    ''' Values are set explicitly, so no member is 1.
    ''' </summary>
    SeriesTreeNode = 2
End Enum

''' <summary>Image indexes of the merge control's tree.</summary>
Public Enum ImageType
    ''' <summary>
    ''' Implicit values: Table is 0 and Column is 1, matching the image list order.
    ''' </summary>
    Table
    Column
End Enum
