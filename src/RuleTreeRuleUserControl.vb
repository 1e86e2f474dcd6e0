''' <summary>
''' Edits a RuleTreeRule's description and export classification through two text boxes, writing
''' trimmed user edits back to the rule and raising Changed. populate copies the rule's values into
''' the boxes on Load and on Refresh. While it runs, _loaded is False, so the TextChanged handlers
''' ignore the text it sets.
''' </summary>
Public Class RuleTreeRuleUserControl
    Implements IRuleTreeRuleEditor

    Private _rule As RuleTreeRule
    ''' <summary>
    ''' Gates both TextChanged handlers. It is False only while populate is writing into the boxes.
    ''' </summary>
    Private _loaded As Boolean

#Region "Constructors"
    Public Sub New(ByVal rule As RuleTreeRule)
        MyBase.New()
        InitializeComponent()

        Me._rule = rule
    End Sub

    Private Sub RuleTreeRuleUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            '' this is superstitiously to avoid the change events
            populate()

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Call this after assigning Rule, since setting the property alone does not update the boxes.
    ''' </summary>
    Public Overrides Sub Refresh()

        MyBase.Refresh()

        '' populate the user controls
        populate()

    End Sub

    Public Property Rule() As RuleTreeRule
        Get
            Return Me._rule
        End Get
        Set(ByVal value As RuleTreeRule)
            Me._rule = value
        End Set
    End Property
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Any exception, such as from a Nothing rule, is swallowed. Finally still sets _loaded True,
    ''' so user edits are handled afterwards.
    ''' </summary>
    Private Sub populate()
        Try
            Me._loaded = False

            Me.DescriptionTextBox.Text = Me._rule.Description
            Me.ClassificationTextBox.Text = Me._rule.ExportClassificationDescription
        Catch ex As Exception

        Finally
            Me._loaded = True
        End Try
    End Sub

    Private Sub DescriptionTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescriptionTextBox.TextChanged
        Try
            If Not Me._loaded Then Exit Sub

            ' Trimming means "  abc " is stored as "abc", while the box itself keeps the spaces.
            Dim description As String = Me.DescriptionTextBox.Text.Trim

            ' Blank or whitespace-only text is ignored, so clearing the box keeps the old
            ' description. Text equal to the stored value raises nothing, and text set by populate
            ' is skipped, so populate causes no Changed event.
            If description <> "" AndAlso description <> Me._rule.Description Then
                Me._rule.Description = description
                ' Listeners receive the rule already updated.
                RaiseEvent Changed(Me, New RuleTreeRuleEditorChangedArgs(Me._rule, False))
            End If

        Catch ex As Exception
            ' Errors from the rule's setter or from Changed listeners are shown to the user rather
            ' than rethrown.
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub ClassificationTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClassificationTextBox.TextChanged
        Try
            If Not Me._loaded Then Exit Sub

            Dim classification As String = Me.ClassificationTextBox.Text.Trim

            ' Same rules as the description handler: blank text is ignored and unchanged text
            ' raises nothing.
            If classification <> "" AndAlso classification <> Me._rule.ExportClassificationDescription Then
                Me._rule.ExportClassificationDescription = classification
                RaiseEvent Changed(Me, New RuleTreeRuleEditorChangedArgs(Me._rule, False))
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region

#Region "RuleTreeRuleEditor Overrides"

    Public Event Changed(ByVal sender As Object, ByVal e As RuleTreeRuleEditorChangedArgs) Implements IRuleTreeRuleEditor.Changed

#End Region

End Class
