''' <summary>
''' Shows the left and right item mappings of one DataRowComparison side by side. It writes the
''' chosen mappings into the comparison and re-raises the change.
''' </summary>
Public Class ComparisonMappingUserControl

    Private _leftUc As DataRowItemMappingUserControl
    Private _rightUc As DataRowItemMappingUserControl
    Private _comp As DatasetComparison   ' this is also like a manager object - part of the mvc pattern
    Private _rowComp As DataRowComparison ' this is the model
    Private _lDt As System.Data.DataTable
    Private _rDt As System.Data.DataTable

    ''' <summary>
    ''' If set to false then layout events are ignored. 
    ''' </summary>
    ''' <remarks>
    ''' Without this flag when a control is added the layout events cascade and messes up the layout.
    ''' Just how to ignore them takes a bit of thinking out
    ''' </remarks>
    Private _processLayout As Boolean

    ''' <summary>
    ''' Leaves both child controls Nothing. Because _processLayout stays False, Layout never reaches
    ''' updateLayout.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public ReadOnly Property Comparison As DataRowComparison
        Get
            Return Me._rowComp
        End Get
    End Property

    Public Sub New(ByVal diff As DatasetComparison, ByVal comp As DataRowComparison, ByVal lDt As DataTable, ByVal rDt As DataTable)
        Me.New()

        _comp = diff
        _rowComp = comp
        _lDt = lDt
        _rDt = rDt

        Me._leftUc = New DataRowItemMappingUserControl(Me._rowComp.Left, Me._lDt)
        Me._rightUc = New DataRowItemMappingUserControl(Me._rowComp.Right, Me._rDt)

        Me.Controls.Add(Me._leftUc)
        Me.Controls.Add(Me._rightUc)

        ' Sized explicitly once, because Layout events raised by Controls.Add are still ignored
        ' here.
        Me.updateLayout()

        AddHandler Me._leftUc.MappingFunctionChanged, AddressOf MappingFunctionChangedHandler
        AddHandler Me._rightUc.MappingFunctionChanged, AddressOf MappingFunctionChangedHandler


        ' Set last, so layout handling starts only after both children exist.
        Me._processLayout = True

    End Sub

    Public Sub MappingFunctionChangedHandler(ByVal sender As DataRowItemMappingUserControl, ByVal map As DataRowItemMapping)
        ' Sender identity picks the side. Anything other than the left control updates Right.
        If sender Is Me._leftUc Then
            Me._rowComp.Left = map
        Else
            Me._rowComp.Right = map
        End If

        ' Raised after the model changes so listeners read the new mapping.
        RaiseMappingFunctionChanged()
    End Sub

    Public Sub SetError()
        Me._leftUc.SetError()
        Me._rightUc.SetError()
    End Sub

    Private Sub ComparisonMappingUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub ComparisonMappingUserControl_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        If Me._processLayout = False Then
            Return
        End If
        Me.updateLayout()
    End Sub

    Private Sub updateLayout()
        Me.updateRightLayout()
        Me.updateLeftLayout()
    End Sub

    Private Sub updateLeftLayout()

        ' Width / 2 is a Double rounded to even on assignment. For example, width 303 gives 151.5,
        ' so newWidth is 152.
        Dim newWidth As Integer = Me.Width / 2
        Dim newHeight As Integer = Me.Height / 2

        Me._leftUc.Top = 0
        Me._leftUc.Left = 0
        Me._leftUc.Width = newWidth
        Me._leftUc.Height = Me.Height

    End Sub

    Private Sub updateRightLayout()

        Dim newWidth As Integer = Me.Width / 2
        Dim newHeight As Integer = Me.Height / 2

        Me._rightUc.Top = 0
        ' The right control starts where the left one ends.
        Me._rightUc.Left = newWidth
        Me._rightUc.Width = newWidth
        Me._rightUc.Height = Me.Height

    End Sub

    Public Event MappingFunctionChanged(ByVal sender As ComparisonMappingUserControl)
    Private Sub RaiseMappingFunctionChanged()
        RaiseEvent MappingFunctionChanged(Me)
    End Sub

End Class
