''' <summary>
''' Profile-wizard steps that build a grouped aggregate over one column, run it, and append an RTF
''' summary of its row count to the shared execution context. BuildLOV copies the cardinality bounds
''' onto the aggregate, and subclasses override it to change the grouping. Execute builds, sets the
''' description, executes, writes the column title once, then writes the body. The analyzing variant
''' first counts distinct values and runs the base only within MaxDistinct. The pattern variant
''' groups by ASCII pattern expressions and reports pattern counts.
''' </summary>
Public Class LOVProfileWizardAction
    Inherits ProfileWizardAction
    Public DataSource As DataSource
    Public Column As AnsiMetaDataObject
    ''' <summary>
    ''' Exclusive upper bound on occurrences per value. LOVDescriptionFactory describes 0 as having
    ''' no upper bound.
    ''' </summary>
    Public CardinalityLessThan As Integer
    Public CardinalityGreaterThan As Integer
    ''' <summary>
    ''' This overload leaves both bounds at 0, which Description reports as a plain "List of
    ''' Values".
    ''' </summary>
    Sub New(ByVal ds As DataSource, ByVal col As AnsiMetaDataObject)
        DataSource = ds
        Me.Column = col
    End Sub
    Public Sub New(ByVal ds As DataSource, ByVal col As AnsiMetaDataObject, ByVal cardLessThan As Integer, ByVal cardGreaterThan As Integer)
        DataSource = ds
        Me.Column = col
        CardinalityLessThan = cardLessThan
        CardinalityGreaterThan = cardGreaterThan
    End Sub
    Public Overrides Function Execute(ByVal args As ProfileWizardActionExecutionContext) As RepositoryObject
        Dim agg As DataSourceAggregate = BuildLOV()
        agg.Description = Me.Description
        agg.Execute()
        ColumnTitle(args, Column)
        ' The aggregate's result row count is reported as the number of unique values.
        annotionBody(args.rtf, agg.Result.Rows.Count)
        Return agg
    End Function

    Protected Sub annotionBody(ByVal rtf As System.Text.StringBuilder, ByVal countUnique As Long)
        rtf.Append("\pard Unique values:" & vbTab & countUnique.ToString & "\par ")
        ' Only counts of 0 and 1 add an explanatory line and a blank line. Larger counts write
        ' nothing more here, and the analyzing variant appends its own closing line.
        If countUnique = 0 Then
            rtf.Append("\pard Every row is NULL. \par \par ")
            Return
        ElseIf countUnique = 1 Then
            rtf.Append("\pard Every row has the same value. \par \par ")
            Return
        End If
    End Sub

    Private Function annotationSubTile() As String
        If Me.CardinalityLessThan = 2 AndAlso Me.CardinalityGreaterThan = 0 Then
            Return Column.ToString & " List of Values where there is only one row for each value"
        End If
        If Me.CardinalityGreaterThan > 0 AndAlso Me.CardinalityLessThan > 0 Then
            If Me.CardinalityLessThan = Me.CardinalityGreaterThan + 2 Then
                Return Column.ToString & " List of Values with exactly " & (Me.CardinalityGreaterThan + 1).ToString & " occurrences"
            End If
            Return Column.ToString & " List of Values with greater than " & Me.CardinalityGreaterThan.ToString & " and less than " & Me.CardinalityLessThan.ToString & " occurrences"
        End If
        Return Column.ToString & " List of Values"
    End Function

    Protected Overridable Function BuildLOV() As DataSourceAggregate
        ' The bounds are copied onto the aggregate, so changing the fields after BuildLOV does not
        ' affect an aggregate that is already built.
        Dim ret As New DataSourceAggregate(Me.DataSource, Column)
        ret.CardinalityLessThan = Me.CardinalityLessThan
        ret.CardinalityGreaterThan = Me.CardinalityGreaterThan
        Return ret
    End Function

    Public Overrides ReadOnly Property Description() As String
        Get
            Return Me.Column.ToString & " " & LOVDescriptionFactory.ListCardinalityDescription(Me.CardinalityGreaterThan, Me.CardinalityLessThan)
        End Get
    End Property
End Class

Public Class LOVProfileWizardAnalyzingAction
    Inherits LOVProfileWizardAction
    Public MaxDistinct As Integer
    Sub New(ByVal ds As DataSource, ByVal col As AnsiMetaDataObject, ByVal maxDistinct As Integer)
        MyBase.New(ds, col)
        Me.MaxDistinct = maxDistinct
    End Sub
    Public Overrides Function Execute(ByVal args As ProfileWizardActionExecutionContext) As RepositoryObject
        ' Counting distinct values first decides whether to run the full list. For example, with
        ' MaxDistinct=50, a count of 50 runs it, while 51 skips it and returns Nothing, so callers
        ' must accept a Nothing result.
        Dim ct As Long = DataSourceAggregate.GetCountUnique(Me.DataSource, Me.Column)
        If ct <= Me.MaxDistinct Then
            Dim ret As RepositoryObject = MyBase.Execute(args)
            args.rtf.Append("\pard List of values generated.\par \par ")
            Return ret
        End If
        ' The title is still written on the skip path, so the report shows the column with its
        ' skipped note.
        ColumnTitle(args, Column)
        args.rtf.Append("\pard List of values skipped.\par \par ")
        Return Nothing
    End Function

    Public Overrides ReadOnly Property Description() As String
        Get
            Return Me.Column.ToString & " List of Values if there are " & Me.MaxDistinct.ToString & " or less values"
        End Get
    End Property
End Class

Public Class LOVProfileWizardPatternAction
    Inherits LOVProfileWizardAction

    Sub New(ByVal ds As DataSource, ByVal col As AnsiMetaDataObject)
        MyBase.New(ds, col)
    End Sub

    Protected Overrides Function BuildLOV() As DataSourceAggregate
        ' Starting from the base keeps the cardinality bounds. Each grouping is then replaced by
        ' an AsciiPatternSqlExpression, so rows are grouped by pattern instead of raw value. The
        ' cast requires the first grouping to be a SqlMetaDataExpression.
        Dim ret As DataSourceAggregate = MyBase.BuildLOV
        Dim first As SqlMetaDataExpression
        For i As Integer = 0 To ret.Groupings.Count - 1
            first = CType(ret.Groupings(0), SqlMetaDataExpression)
            Dim newExpr As AsciiPatternSqlExpression = New AsciiPatternSqlExpression(first)
            ret.Groupings(i) = newExpr
        Next
        Return ret
    End Function

    Public Overrides Function Execute(ByVal args As ProfileWizardActionExecutionContext) As RepositoryObject
        ' Repeats the base sequence instead of calling MyBase.Execute, so the pattern body is
        ' written in place of the value body.
        Dim agg As DataSourceAggregate = BuildLOV()
        agg.Description = Me.Description
        agg.Execute()
        ColumnTitle(args, Column)
        annotionPatternBody(args.rtf, agg.Result.Rows.Count)
        Return agg
    End Function

    Protected Sub annotionPatternBody(ByVal rtf As System.Text.StringBuilder, ByVal patternCount As Long)
        rtf.Append("\pard Unique patterns:" & vbTab & patternCount.ToString & "\par ")
        ' Zero patterns is reported as NULL or empty rows, whereas the value variant mentions only
        ' NULL.
        If patternCount = 0 Then
            rtf.Append("\pard Every row is NULL or empty. \par \par ")
            Return
        ElseIf patternCount = 1 Then
            rtf.Append("\pard Every row has the same pattern. \par \par ")
            Return
        Else
            rtf.Append("\pard List of Patterns Generated. \par \par ")
        End If
    End Sub

    Public Overrides ReadOnly Property Description() As String
        Get
            Return Me.Column.ToString & " " & LOVDescriptionFactory.PatternCardinalityDescription(Me.CardinalityGreaterThan, Me.CardinalityLessThan)
        End Get
    End Property
End Class
