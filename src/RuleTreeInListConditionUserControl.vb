''' <summary>
''' Edits an in-list condition as a checked list of its RuleDomain values plus an include-null box,
''' writing each change straight into the condition and raising Changed. On load it fills the list
''' from RuleDomain and ValueSelected, labels it with the column and the type name of the first
''' domain value, and grows so every item shows. The _loaded flag keeps the population done during
''' load from raising Changed. Delete is raised from the delete label for the host to act on.
''' </summary>
Public Class RuleTreeInListConditionUserControl
    Implements IRuleTreeConditionEditor

    Private _rule As RuleTreeRule
    Private _ruleCondition As RuleTreeInListCondition
    ''' <summary>
    ''' Stays False until Load finishes, and is set then even if Load fails part way.
    ''' </summary>
    Private _loaded As Boolean

    Public Sub New()
        MyBase.new()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub New(ByVal rule As RuleTreeRule, ByVal ruleCondition As RuleTreeInListCondition)
        Me.New()
        _rule = rule
        _ruleCondition = ruleCondition
    End Sub

    Private Sub RuleTreeInListConditionUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ListBoxHelper.AddItemsCheckMenuHandlers(ItemsListBox, ItemsListContextMenu.MenuItems)

            populateList()

            ' RuleDomain(0) needs at least one domain value; with an empty domain this throws
            ' after the list is filled, and the label keeps its text.
            ColumnNameLabel.Text = _ruleCondition.ValueExpression.Column + " " + _ruleCondition.RuleDomain(0).GetType.Name
        Catch ex As Exception
        Finally
            ' Set in Finally, so user edits raise Changed even when loading threw.
            _loaded = True
        End Try
    End Sub

    Private Sub populateList()
        Try
            ItemsListBox.BeginUpdate()
            ItemsListBox.Items.Clear()
            For i As Integer = 0 To _ruleCondition.RuleDomain.Length - 1
                ItemsListBox.Items.Add(_ruleCondition.RuleDomain(i))
                ' List index i matches domain index i, which ItemsListBox_ItemCheck relies on to
                ' map e.Index back to ValueSelected. SetItemChecked raises ItemCheck, but with
                ' _loaded still False no Changed is raised.
                ItemsListBox.SetItemChecked(i, _ruleCondition.ValueSelected(i))
            Next
            ' This fires CheckedChanged as well, and _loaded keeps that silent too.
            IncludeNullCheckBox.Checked = _ruleCondition.IncludeNull

            ResizeToDisplayAll()
        Catch ex As Exception
        Finally
            ItemsListBox.EndUpdate()
        End Try
    End Sub

    Public Sub ResizeToDisplayAll()
        Try

            Dim totalLBHeight As Integer = ItemsListBox.Items.Count * ItemsListBox.ItemHeight
            ' Example: 12 items at ItemHeight 16 need 192 pixels, so with a 100-pixel client area
            ' the control grows by 92; a larger client area makes it shrink.
            Height += totalLBHeight - ItemsListBox.ClientRectangle.Height

        Catch ex As Exception
        End Try
    End Sub

    Private Sub ItemsListBox_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ItemsListBox.ItemCheck
        Try
            ' ItemCheck fires before the check state changes, so NewValue, not the list's current
            ' state, is written, and Indeterminate counts as unchecked.
            _ruleCondition.ValueSelected(e.Index) = (e.NewValue = CheckState.Checked)
            raiseChangeEvent()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub IncludeNullCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncludeNullCheckBox.CheckedChanged
        Try
            _ruleCondition.IncludeNull = IncludeNullCheckBox.Checked
            raiseChangeEvent()
        Catch ex As Exception
        End Try
    End Sub

    Public Event Changed(ByVal sender As Object, ByVal args As RuleTreeConditionEditorEventArgs) Implements IRuleTreeConditionEditor.Changed
    Sub raiseChangeEvent()
        If _loaded Then RaiseEvent Changed(Me, New RuleTreeConditionEditorEventArgs(_rule, _ruleCondition))
    End Sub

    Public Event Delete(ByVal sender As Object, ByVal args As RuleTreeConditionEditorEventArgs) Implements IRuleTreeConditionEditor.Delete

    Private Sub DeleteLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteLabel.Click
        RaiseEvent Delete(Me, New RuleTreeConditionEditorEventArgs(_rule, _ruleCondition))
    End Sub
End Class
