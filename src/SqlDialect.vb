' Builds SQL text by string concatenation, with a base class that emits generic SQL and subclasses
' that override single fragments for particular databases. Callers compose larger statements from
' small pieces (literals, predicates, aggregates, joins and clause lists), and each piece is an
' overridable call, so base-class helpers such as AggregateCountNull pick up a subclass's
' CaseSearched or IsNull. No method runs SQL or checks the text it wraps; every input expression
' is spliced in as given. The protected character and mask strings are shared state that the ASCII
' pattern helpers read.
Imports System.Text
Imports System.Text.RegularExpressions

Public Class SqlDialect

    ''' <summary>
    ''' ANSIJoin indexes its keyword array by these values, so the member order here must match that
    ''' array's order.
    ''' </summary>
    Public Enum AnsiJoinType
        Inner
        LeftOuter
        RightOuter
        FullOuter
        Cross
    End Enum

    ''' <summary>
    ''' Each mask below repeats one character to the length of its source set, so position i of a
    ''' source string lines up with position i of its mask: lowercase letters map to 'a', uppercase
    ''' letters to 'A' and digits to '9'.
    ''' </summary>
    Protected AsciiLowerCaseLetters As String = "abcdefghijklmnopqrstuvwxyz"
    Protected AsciiUpperCaseLetters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Protected AsciiNumbers As String = "0123456789"
    Protected AsciiLowerCaseLettersMask As String = New String("a"c, AsciiLowerCaseLetters.Length)
    Protected AsciiUpperCaseLettersMask As String = New String("A"c, AsciiUpperCaseLetters.Length)
    Protected AsciiNumbersMask As String = New String("9"c, AsciiNumbers.Length)
    ''' <summary>
    ''' Joined in the same order as the combined mask on the next line, so the 62 characters and the
    ''' 62 mask characters stay aligned.
    ''' </summary>
    Protected AsciiLettersAndNumbers As String = AsciiLowerCaseLetters + AsciiUpperCaseLetters + AsciiNumbers
    Protected AsciiLettersAndNumbersMask As String = AsciiLowerCaseLettersMask + AsciiUpperCaseLettersMask + AsciiNumbersMask

    ''' <summary>
    ''' Dispatches on the runtime type so that dates and strings get quoted forms, while numbers and
    ''' others use ToString unquoted; a Nothing argument reaches the last branch and its ToString
    ''' call throws.
    ''' </summary>
    Public Overridable Function Literal(ByVal o As Object) As String
        If TypeOf (o) Is Date Then
            Return Literal(CType(o, Date))
        ElseIf TypeOf (o) Is String Then
            Return Literal(CStr(o))
        Else
            Return o.ToString
        End If
    End Function

    Public Overridable Function Literal(ByVal s As String) As String
        ' Doubles each embedded single quote, so O'Brien becomes 'O''Brien'.
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    Public Overridable Function Literal(ByVal d As Date) As String
        Return String.Format("'{0:yyyy-MM-dd HH:mm:ss}'", d)
    End Function

    Public Overridable Function StringLength(ByVal sqlExpr As String) As String
        Return "len(" & sqlExpr & ")"
    End Function

    Public Overridable Function StringStartsWith(ByVal s As String) As String
        Return "Like '" + s + "%'"
    End Function

    Public Function Null() As String
        Return "NULL"
    End Function

    Public Overridable Function IsNull(ByVal nullExpr As String) As String
        Return "(" & nullExpr & ") is null"
    End Function

    Public Overridable Function IsNotNull(ByVal nullExpr As String) As String
        Return "(" & nullExpr & ") is not null"
    End Function

    Public Overridable Function IsNullOrEqualsValue(ByVal nullExpr As String, ByVal valueExpr As String) As String
        ' nullExpr appears twice in the result, so it is evaluated twice by the database.
        Return "(" & nullExpr & ") is null or (" & nullExpr & ") = " & valueExpr
    End Function

    Public Overridable Function IsNullOrEqualsValue( _
    ByVal predicate As String, _
    ByVal pp As DataAccessFactory.ParameterPlaceholder _
    ) As String

        ' Picks the SQL form from the parameter's current value, since comparing with "= NULL"
        ' never matches in SQL; when the value is Nothing or DBNull the placeholder token is left
        ' out of the text entirely.
        If pp.DataParameter.Value Is Nothing OrElse pp.DataParameter.Value Is System.DBNull.Value Then
            Return "(" & predicate & " is null)"
        Else
            Return "(" & predicate & " = " & pp.CommandToken & ")"
        End If
    End Function

    Public Function AggregateSum(ByVal expr As String) As String
        Return "sum(" & expr & ")"
    End Function

    Public Function AggregateMin(ByVal expr As String) As String
        Return "min(" & expr & ")"
    End Function

    Public Function AggregateMax(ByVal expr As String) As String
        Return "max(" & expr & ")"
    End Function

    Public Function AggregateCount(ByVal expr As String) As String
        Return "Count(" & expr & ")"
    End Function

    Public Function AggregateCountAll() As String
        Return "Count(*)"
    End Function

    Public Overridable Function AggregateCountDistinct(ByVal expr As String) As String
        Return "count(distinct(" & expr & "))"
    End Function

    Public Function AggregateAvg(ByVal expr As String) As String
        Return "avg(" & expr & ")"
    End Function

    Public Function AggregateCountNull(ByVal expr As String) As String
        ' Counts nulls by summing 1 or 0 per row; CaseSearched and IsNull are overridable, so the
        ' OLE text dialect yields sum(iif((x) is null, 1, 0)).
        Return "sum(" & Me.CaseSearched(Me.IsNull(expr), "1", "0") & ")"
    End Function

    Public Function AggregateCountNotNull(ByVal expr As String) As String
        Return "sum(" & Me.CaseSearched(Me.IsNotNull(expr), "1", "0") & ")"
    End Function

    Public Overridable Function CountUniqueStatement(ByVal tableName As String, ByVal columnName As String) As String
        Return "select count(distinct(" & columnName & ")) from " & tableName
    End Function

    Public Overridable Function IsValidObjectIdentifier(ByVal identifier As String) As Boolean
        ' The Static regex is built once and kept across calls; it needs an ASCII letter first and
        ' then only letters, digits, underscore, dollar or hash, so an empty string or a leading
        ' space fails.
        Static sti As New Regex("^[a-zA-Z][a-z0-9A-Z_$#]*$")
        Return sti.IsMatch(identifier)
    End Function

    Public Overridable Function QuoteIdentifier(ByVal identifier As String) As String
        ' Blank or whitespace-only names return Nothing rather than an empty string.
        If identifier = "" OrElse identifier.Trim = "" Then
            Return Nothing
        End If

        ' A name already wrapped in double quotes is returned unchanged, without trimming.
        If identifier.StartsWith("""") And identifier.EndsWith("""") Then
            Return identifier
        Else

            ' The check runs on the untrimmed name, but quoting trims it: " abc" fails the pattern
            ' and becomes "abc" in double quotes, while Customer_1 passes and is returned bare.
            If Not IsValidObjectIdentifier(identifier) Then
                Return """" + identifier.Trim + """"
            Else
                Return identifier
            End If
        End If
    End Function

    Public Overridable Function QuoteColumnIdentifier(ByVal identifier As String) As String
        If identifier = "" OrElse identifier.Trim = "" Then
            Return Nothing
        End If

        ' The star wildcard is passed through exactly as given, surrounding spaces included, so it
        ' is never quoted.
        If identifier.Trim() = "*" Then
            Return identifier
        Else
            Return Me.QuoteIdentifier(identifier)
        End If
    End Function

    Public Function AndPredicate(ByVal leftSql As String, ByVal rightSql As String) As String
        Return "(" & leftSql & ") and (" & rightSql & ")"
    End Function

    Public Function AndNotPredicate(ByVal leftSql As String, ByVal rightSql As String) As String
        Return "(" & leftSql & ") and not(" & rightSql & ")"
    End Function

    Public Function OrPredicate(ByVal leftSql As String, ByVal rightSql As String) As String
        Return "(" & leftSql & ") or (" & rightSql & ")"
    End Function

    Public Function OrNotPredicate(ByVal leftSql As String, ByVal rightSql As String) As String
        Return "(" & leftSql & ") or not(" & rightSql & ")"
    End Function

    Public Function EqualsPredicate(ByVal leftSql As String, ByVal rightSql As String) As String
        Return "(" & leftSql & ") = (" & rightSql & ")"
    End Function

    Public Overridable Function TruePredicate() As String
        Return "1=1"
    End Function

    Public Overridable Function FalsePredicate() As String
        Return "1=2"
    End Function

    Public Overridable Function Between(ByVal expression As String, ByVal startSqlExpression As String, ByVal endSqlExpression As String) As String
        ' Both bounds are inclusive and the expression is written twice.
        Return expression + " >= " + startSqlExpression + " and " + expression + " <= " + endSqlExpression
    End Function

    Public Overridable Function BetweenLiteral(ByVal expression As String, ByVal startLiteral As Object, ByVal endLiteral As Object) As String
        Return expression + " >= " + Literal(startLiteral) + " and " + expression + " <= " + Literal(endLiteral)
    End Function

    ''' <summary>
    ''' The counter only suppresses the separator before the first item; each item goes through
    ''' Literal, so strings are quoted and dates use the dialect's date format, and an empty
    ''' collection yields "x in ()".
    ''' </summary>
    Public Overridable Function InListLiteral(ByVal expression As String, ByVal valueList As ICollection) As String
        Dim sb As New Text.StringBuilder
        sb.Append(expression)
        sb.Append(" in (")

        Dim item As Object
        Dim i As Integer
        For Each item In valueList
            If i > 0 Then sb.Append(", ")
            sb.Append(Me.Literal(item))
            i += 1
        Next

        sb.Append(")")
        Return sb.ToString
    End Function

    <Obsolete()> _
    Public Overridable Function CaseSearched(ByVal whenExpr As String, ByVal thenExpr As String) As String
        Return "case when " & whenExpr & " then " & thenExpr & " end"
    End Function

    Public Overridable Function CaseSearched(ByVal whenExpr As String, ByVal thenExpr As String, ByVal elseExpr As String) As String
        Return "case when " & whenExpr & " then " & thenExpr & " else " + elseExpr + " end"
    End Function

    ''' <summary>
    ''' The clauses are written in SQL order, each on its own line ending in CRLF; the select clause
    ''' is always written, and any other clause that is empty or Nothing is left out, so ("a", "t",
    ''' "", "", "", "a") gives select a, from t and order by a on three lines.
    ''' </summary>
    Public Overridable Function SelectStatement(ByVal selectExpr As String, ByVal fromExpr As String, ByVal whereExpr As String, ByVal groupExpr As String, ByVal havingExpr As String, ByVal orderExpr As String) As String
        Dim sql As New StringBuilder(1024)
        sql.Append("select ")
        sql.Append(selectExpr)
        sql.Append(vbCrLf)

        If Not fromExpr = "" Then
            sql.Append("from ")
            sql.Append(fromExpr)
            sql.Append(vbCrLf)
        End If

        If Not whereExpr = "" Then
            sql.Append("where ")
            sql.Append(whereExpr)
            sql.Append(vbCrLf)
        End If

        If Not groupExpr = "" Then
            sql.Append("group by ")
            sql.Append(groupExpr)
            sql.Append(vbCrLf)
        End If

        If Not havingExpr = "" Then
            sql.Append("having ")
            sql.Append(havingExpr)
            sql.Append(vbCrLf)
        End If

        If Not orderExpr = "" Then
            sql.Append("order by ")
            sql.Append(orderExpr)
            sql.Append(vbCrLf)
        End If

        Return sql.ToString
    End Function

    Public Overridable Function Rounded(ByVal expr As String) As String
        Return "round(" & expr & ")"
    End Function

    Public Overridable Function Rounded(ByVal expr As String, ByVal scale As Integer) As String
        Return "round(" & expr & ", " & scale.ToString & ")"
    End Function

    Public Function ANSIJoin(ByVal join As SqlDialect.AnsiJoinType) As String
        ' CInt(join) is the array index, so Cross (4) gives "cross join"; a value outside 0 to 4
        ' throws an index error.
        Dim joins() As String = {"inner join", "left outer join", "right outer join", "full outer join", "cross join"}
        Return joins(CInt(join))
    End Function

    Public Function ANSIJoin(ByVal tableA As String, ByVal joinType As AnsiJoinType, ByVal tableB As String, ByVal joinExpr As String) As String
        Return tableA + " " + ANSIJoin(joinType) + " " + tableB + " on " + joinExpr
    End Function

    Public Function InsertStatement(ByVal tableExpr As String, ByVal columnsExpr As String, ByVal valuesExpr As String) As String
        Return "insert into " & tableExpr & " (" & columnsExpr & ") values (" & valuesExpr & ")"
    End Function

    Public Function InsertStatement(ByVal tableExpr As String, ByVal columnsExprs As IEnumerable, ByVal valuesExprs As IEnumerable) As String
        ' Each sequence is joined separately with ", ", and the text is then passed to the string
        ' overload.
        Return InsertStatement(tableExpr, SeperatedList(columnsExprs), SeperatedList(valuesExprs))
    End Function

    Public Function DropTable(ByVal tableName As String) As String
        Return "drop table " & tableName
    End Function

    Public Function CreateTable(ByVal tableName As String, ByVal columnExpr As String) As String
        Return "create table " & tableName & "(" & columnExpr & ")"
    End Function

    Public Function CreateTable(ByVal tableName As String, ByVal columnExpr As IEnumerable) As String
        Return "create table " & tableName & "(" & SeperatedList(columnExpr) & ")"
    End Function

    Public Function DropView(ByVal tableName As String) As String
        Return "drop view " & tableName
    End Function

    Public Function CreateView(ByVal tableName As String, ByVal columnExpr As String) As String
        Return "create view " & tableName & "(" & columnExpr & ")"
    End Function

    Public Function CreateView(ByVal tableName As String, ByVal columnExpr As IEnumerable) As String
        Return "create view " & tableName & "(" & SeperatedList(columnExpr) & ")"
    End Function

    Public Overridable Function DropSchema(ByVal name As String) As String
        Return "drop schema " & name
    End Function

    Public Function SeperatedList(ByVal strings As IEnumerable) As String
        Return SeperatedList(", ", strings)
    End Function

    ''' <summary>
    ''' Items whose ToString is empty are skipped and do not count, so the separator never doubles:
    ''' {"a", "", "b"} gives "a, b"; a Nothing item throws at ToString.
    ''' </summary>
    Public Function SeperatedList(ByVal seperator As String, ByVal strings As IEnumerable) As String
        Dim sb As New Text.StringBuilder(1024)
        Dim item As Object
        Dim itemString As String
        Dim i As Integer
        For Each item In strings
            itemString = item.ToString
            If Not itemString = "" Then
                If i > 0 Then sb.Append(seperator)
                sb.Append(itemString)
                i += 1
            End If
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Works like the overload above, but wraps each kept item in the prefix and suffix; a skipped
    ''' empty item gets neither.
    ''' </summary>
    Public Function SeperatedList( _
    ByVal seperator As String, _
    ByVal itemPrefix As String, _
    ByVal strings As IEnumerable, _
    ByVal itemSufix As String _
    ) As String
        Dim sb As New Text.StringBuilder(1024)
        Dim item As Object
        Dim itemString As String
        Dim i As Integer
        For Each item In strings
            itemString = item.ToString
            If Not itemString = "" Then
                If i > 0 Then sb.Append(seperator)
                sb.Append(itemPrefix)
                sb.Append(itemString)
                sb.Append(itemSufix)
                i += 1
            End If
        Next
        Return sb.ToString
    End Function

    Public Overridable Function AliasExpression(ByVal expr As String, ByVal aliasExpr As String) As String
        Return expr & " as " & aliasExpr
    End Function

    Public Overridable Function AliasedColumn(ByVal colName As String, ByVal aliasExpr As String) As String
        ' The column name goes through QuoteColumnIdentifier, so a star stays bare and a blank
        ' name adds nothing after the dot.
        Return aliasExpr & "." & QuoteColumnIdentifier(colName)
    End Function

    Public Function AllColumnsClause() As String
        Return "*"
    End Function

    Public Overridable Function AsciiPatternSql(ByVal sourceExpression As String) As String
        ' Maps each ASCII letter and digit to its class character through nested replace calls, so
        ' Ab3- becomes Aa9- and other characters are kept.
        Return Me.OracleTranslateAsReplace(sourceExpression, Me.AsciiLettersAndNumbers, Me.AsciiLettersAndNumbersMask)
    End Function

    ''' <summary>
    ''' Wraps the operand in one replace call per character of fromChars, so the first character is
    ''' the innermost, applied first; toChars must be at least as long as fromChars or the indexing
    ''' throws. With the ASCII masks, each class character maps to itself, so later replace calls
    ''' never change what earlier ones produced.
    ''' </summary>
    Public Function OracleTranslateAsReplace(ByVal sourceExpression As String, ByVal fromChars As String, ByVal toChars As String) As String
        Dim operand As String = sourceExpression
        Dim fromArray As Char() = fromChars.ToCharArray()
        Dim toArray As Char() = toChars.ToCharArray()
        Dim i As Integer
        For i = 0 To fromChars.Length - 1
            operand = "replace(" & operand & ", '" & fromArray(i) & "', '" & toArray(i) & "')"
        Next
        Return operand
    End Function

    Public Overridable Function ToUpperSql(ByVal sourceExpression As String) As String
        Return "upper(" & sourceExpression & ")"
    End Function

    Public Overridable Function ToLowerSql(ByVal sourceExpression As String) As String
        Return "lower(" & sourceExpression & ")"
    End Function

    Public Overridable Function TrimSql(ByVal sourceExpression As String) As String
        Return "ltrim(rtrim(" & sourceExpression & "))"
    End Function

End Class

''' <summary>
''' Oracle forms for dates, lengths, aliases, distinct counts, trimming and schema removal; all
''' other fragments come from the base class.
''' </summary>
Public Class OracleSqlDialect
    Inherits SqlDialect

    Public Overrides Function Literal(ByVal d As Date) As String
        ' The .NET pattern and the Oracle mask list the same fields in the same order, so
        ' 2021-03-04 05:06:07 is written as 20210304050607 and read back with 'yyyymmddhh24miss'.
        Return String.Format("to_date('{0:yyyyMMddHHmmss}', 'yyyymmddhh24miss')", d)
    End Function

    Public Overrides Function StringLength(ByVal sqlExpression As String) As String
        Return "length(" & sqlExpression & ")"
    End Function

    Public Overrides Function AliasExpression(ByVal expr As String, ByVal aliasExpr As String) As String
        ' Oracle table aliases take no "as" keyword, so the alias is written after a single space.
        Return expr & " " & aliasExpr
    End Function

    Public Overrides Function AggregateCountDistinct(ByVal expr As String) As String
        Return "count(unique((" & expr & ")))"
    End Function

    Public Overrides Function AsciiPatternSql(ByVal sourceExpression As String) As String
        ' One translate call replaces the 62 nested replace calls of the base version, using the
        ' same aligned source and mask strings.
        Return "translate(" & sourceExpression & ", '" & AsciiLettersAndNumbers & "', '" & AsciiLettersAndNumbersMask & "')"
    End Function

    Public Overrides Function TrimSql(ByVal sourceExpression As String) As String
        Return "trim(" & sourceExpression & ")"
    End Function

    Public Overrides Function CountUniqueStatement(ByVal tableName As String, ByVal columnName As String) As String
        Return "select count(unique(" & columnName & ")) from " & tableName
    End Function

    Public Overrides Function DropSchema(ByVal name As String) As String
        ' Dropping a schema is written as dropping its owning user together with all of its
        ' objects.
        Return "drop user " & name & " cascade"
    End Function
End Class

''' <summary>
''' Dialect for OLE DB text sources: dates are wrapped in #, names always in brackets, and
''' conditionals are written with iif instead of case.
''' </summary>
Public Class OleTextSqlDialect
    Inherits SqlDialect

    Public Overrides Function Literal(ByVal d As Date) As String
        Return String.Format("#{0:yyyy-MM-dd HH:mm:ss}#", d)
    End Function

    Public Overrides Function StringLength(ByVal sqlExpr As String) As String
        Return "length(" & sqlExpr & ")"
    End Function

    Public Overrides Function ToUpperSql(ByVal sourceExpression As String) As String
        Return "ucase(" & sourceExpression & ")"
    End Function

    Public Overrides Function ToLowerSql(ByVal sourceExpression As String) As String
        Return "lcase(" & sourceExpression & ")"
    End Function

    Public Overrides Function TrimSql(ByVal sourceExpression As String) As String
        Return "trim(" & sourceExpression & ")"
    End Function

    <Obsolete()> _
    Public Overrides Function CaseSearched(ByVal whenExpr As String, ByVal thenExpr As String) As String
        ' Because CaseSearched is overridable, base-class helpers that call it, such as
        ' AggregateCountNull, emit iif here too.
        Return "iif(" & whenExpr & ", " & thenExpr & ", NULL)"
    End Function

    Public Overrides Function CaseSearched(ByVal whenExpr As String, ByVal thenExpr As String, ByVal elseExpr As String) As String
        Return "iif(" & whenExpr & ", " & thenExpr & ", " + elseExpr + ")"
    End Function

    Public Overrides Function CountUniqueStatement(ByVal tableName As String, ByVal columnName As String) As String
        ' Counts distinct values through a subquery that selects the distinct column, instead of
        ' the base count(distinct(...)) form.
        Return "select count(*) from (select distinct(" + columnName + ") from " + tableName + ")"
    End Function

    Public Overrides Function IsValidObjectIdentifier(ByVal identifier As String) As Boolean
        Static ti As New Regex("^[a-zA-Z][a-z0-9A-Z_\.]*$")
        Return ti.IsMatch(identifier)
    End Function

    Public Overrides Function QuoteIdentifier(ByVal identifier As String) As String
        ' Delegates to the shared method, so names are always bracketed whether or not they match
        ' the identifier pattern.
        Return GlobalQuoteIdentifier(identifier)
    End Function

    ''' <summary>
    ''' Shared so that it can be called without an instance; blank names give Nothing and names
    ''' already in brackets are returned as they are.
    ''' </summary>
    Public Shared Function GlobalQuoteIdentifier(ByVal identifier As String) As String
        If identifier = "" OrElse identifier.Trim = "" Then
            Return Nothing
        End If

        If identifier.StartsWith("[") AndAlso identifier.EndsWith("]") Then
            Return identifier
        Else

            ' Every ".txt" in the name becomes "#txt" before bracketing, so sales.txt becomes
            ' [sales#txt]; after the replace the name no longer ends in .txt, so the recursion
            ' stops after one extra call.
            If identifier.EndsWith(".txt") Then
                Return GlobalQuoteIdentifier(identifier.Replace(".txt", "#txt"))
            Else
                Return "[" & identifier.Trim() & "]"
            End If
        End If
    End Function

    Public Overrides Function AsciiPatternSql(ByVal sourceExpression As String) As String
        Return Me.translateAsTextDriverCase(sourceExpression, 16)
    End Function

    ''' <summary>
    ''' Builds one iif chain per character position and joins them with &amp;, giving each position
    ''' '9', 'A' or 'a' when its ASCII code falls in the digit, uppercase or lowercase range, and
    ''' the character itself otherwise. Positions are capped at 16, and a count of zero or less
    ''' gives an empty string.
    ''' </summary>
    Public Function translateAsTextDriverCase(ByVal expression As String, ByVal significantPlaces As Integer) As String
        Dim cmd As New StringBuilder

        If significantPlaces > 16 Then significantPlaces = 16

        Dim i As Integer
        For i = 1 To significantPlaces
            ' The first position only tests the whole value for NULL; later positions also yield
            ' NULL once the value is shorter than i.
            If i = 1 Then
                cmd.Append("iif(")
                cmd.Append(expression)
                cmd.Append(" is NULL, NULL, ")
            Else
                cmd.Append(" & ")
                cmd.Append("iif(")
                cmd.Append(expression)
                cmd.Append(" is NULL OR len(")
                cmd.Append(expression)
                cmd.Append(") < ")
                cmd.Append(i.ToString)
                cmd.Append(", NULL,")
            End If

            cmd.Append("iif(asc(mid(")
            cmd.Append(expression)
            cmd.Append(", ")
            cmd.Append(i.ToString)
            cmd.Append(",1)) between 48 and 57, '9', ")
            cmd.Append("iif(asc(mid(")
            cmd.Append(expression)
            cmd.Append(", ")
            cmd.Append(i.ToString)
            cmd.Append(",1)) between 65 and 90, 'A', ")
            cmd.Append("iif(asc(mid(")
            cmd.Append(expression)
            cmd.Append(", ")
            cmd.Append(i.ToString)
            cmd.Append(",1)) between 97 and 122, 'a', ")
            cmd.Append("mid(")
            cmd.Append(expression)
            cmd.Append(", ")
            cmd.Append(i.ToString)
            cmd.Append(",1))))) ")
        Next

        Return cmd.ToString
    End Function

End Class

''' <summary>
''' SQL Server forms: dates use the same quoted text as the base class, and a schema is dropped as a
''' database.
''' </summary>
Public Class SqlServerSqlDialect
    Inherits SqlDialect

    Public Overrides Function Literal(ByVal d As Date) As String
        Return String.Format("'{0:yyyy-MM-dd HH:mm:ss}'", d)
    End Function

    Public Overrides Function DropSchema(ByVal name As String) As String
        Return "drop database " & name
    End Function
End Class

''' <summary>
''' Teradata forms: date-only literals, database drops, its own trim and case functions, and a
''' case-based ASCII pattern.
''' </summary>
Public Class TeradataSqlDialect
    Inherits SqlDialect

    Public Overrides Function Literal(ByVal d As Date) As String
        ' Only the date part is written, so any time of day is dropped.
        Return String.Format("'{0:yyyy-MM-dd}'", d)
    End Function

    Public Overrides Function DropSchema(ByVal name As String) As String
        Return "drop database " & name
    End Function

    Public Overrides Function AsciiPatternSql(ByVal sourceExpression As String) As String
        ' Only the first 16 characters of the value take part in the pattern.
        Return translateAsTeradataCase(sourceExpression, 16)
    End Function

    ''' <summary>
    ''' Classifies each position by testing whether the character is found in the lowercase,
    ''' uppercase or digit strings from the shared fields, since index returns more than zero only
    ''' on a match.
    ''' </summary>
    Public Function translateAsTeradataCaseOrig(ByVal expression As String, ByVal significantPlaces As Integer) As String
        Dim cmd As New StringBuilder
        cmd.Append("(case ")
        cmd.Append(" when ")
        cmd.Append(expression)
        cmd.Append(" is null then null ")
        cmd.Append(" when ")
        cmd.Append(expression)
        cmd.Append(" ='' then '' ")
        cmd.Append(" else ")
        Dim i As Integer
        For i = 1 To significantPlaces
            If i > 1 Then
                cmd.Append(" || ")
            End If

            cmd.Append("(case ")
            cmd.Append("when characters(")
            cmd.Append(expression)
            cmd.Append(") < ")
            cmd.Append(i.ToString)
            cmd.Append(" then '' ")
            cmd.Append("when index('")
            cmd.Append(Me.AsciiLowerCaseLetters)
            cmd.Append("', substr(")
            cmd.Append(expression)
            cmd.Append(", ")
            cmd.Append(i.ToString)
            cmd.Append(", 1) (cs)) > 0 then 'a' ")
            cmd.Append("when index('")
            cmd.Append(Me.AsciiUpperCaseLetters)
            cmd.Append("', substr(")
            cmd.Append(expression)
            cmd.Append(", ")
            cmd.Append(i.ToString)
            cmd.Append(", 1) (cs)) > 0 then 'A' ")
            cmd.Append("when index('")
            cmd.Append(Me.AsciiNumbers)
            cmd.Append("', substr(")
            cmd.Append(expression)
            cmd.Append(", ")
            cmd.Append(i.ToString)
            cmd.Append(", 1) (cs)) > 0 then '9' ")
            cmd.Append("else  substr(")
            cmd.Append(expression)
            cmd.Append(", ")
            cmd.Append(i.ToString)
            cmd.Append(", 1) end)")
        Next
        cmd.Append(" end)")
        Return cmd.ToString
    End Function

    ''' <summary>
    ''' The outer case keeps NULL as NULL and an empty string as empty; otherwise it joins one inner
    ''' case per position with ||. Positions past the value's length give '', so Ab3- becomes Aa9-
    ''' followed by 12 empty pieces, with no padding.
    ''' </summary>
    Public Function translateAsTeradataCase(ByVal expression As String, ByVal significantPlaces As Integer) As String
        Dim cmd As New StringBuilder
        cmd.Append("(case ")
        cmd.Append(" when ")
        cmd.Append(expression)
        cmd.Append(" is null then null ")
        cmd.Append(" when ")
        cmd.Append(expression)
        cmd.Append(" ='' then '' ")
        cmd.Append(" else ")
        Dim i As Integer
        For i = 1 To significantPlaces
            If i > 1 Then
                cmd.Append(" || ")
            End If

            ' The (cs) attribute makes the substring case specific, so the a to z and A to Z
            ' ranges below are compared by case.
            Dim subStrExp As String = "substr(" & expression & " (cs), " & i.ToString & ", 1) "

            cmd.Append("(case ")
            cmd.Append("when characters(")
            cmd.Append(expression)
            cmd.Append(") < ")
            cmd.Append(i.ToString)
            cmd.Append(" then '' ")
            cmd.Append("when ")
            cmd.Append(subStrExp)
            cmd.Append(" between 'a' and 'z' then 'a' ")
            cmd.Append("when ")
            cmd.Append(subStrExp)
            cmd.Append(" between 'A' and 'Z' then 'A' ")
            cmd.Append("when ")
            cmd.Append(subStrExp)
            cmd.Append(" between '0' and '9' then '9' ")
            ' A character outside the three ranges is copied through unchanged.
            cmd.Append("else  ")
            cmd.Append(subStrExp)
            cmd.Append(" end)")
        Next
        cmd.Append(" end)")
        Return cmd.ToString
    End Function

    Public Overrides Function ToLowerSql(ByVal sourceExpression As String) As String
        Return "lower(" & sourceExpression & ")"
    End Function

    Public Overrides Function ToUpperSql(ByVal sourceExpression As String) As String
        Return "upper(" & sourceExpression & ")"
    End Function

    Public Overrides Function TrimSql(ByVal sourceExpression As String) As String
        Return "trim(" & sourceExpression & ")"
    End Function

End Class

''' <summary>
''' Firebird forms: date-only literals, strlen, a "starts with" prefix test and a trim that covers
''' both ends.
''' </summary>
Public Class FirebirdSqlDialect
    Inherits SqlDialect

    Public Overrides Function Literal(ByVal d As Date) As String
        Return String.Format("'{0:yyyy-MM-dd}'", d)
    End Function

    Public Overrides Function StringLength(ByVal sqlExpression As String) As String
        Return "strlen(" & sqlExpression & ")"
    End Function

    Public Overrides Function StringStartsWith(ByVal s As String) As String
        ' Gives Firebird's prefix operator in place of a Like pattern ending in %; the text is
        ' placed between quotes unchanged.
        Return "starts with '" + s + "'"
    End Function

    ''' <summary>
    ''' Firebird has no built-in ltrim or rtrim; its trim cuts both ends.
    ''' </summary>
    Public Overrides Function TrimSql(ByVal sourceExpression As String) As String
        Return "trim(" & sourceExpression & ")"
    End Function

End Class

''' <summary>
''' Inherits the OLE text forms, so dates are delimited by # and names by brackets, but
''' SelectStatement produces only filter text.
''' </summary>
Public Class DataTableSqlDialect
    Inherits OleTextSqlDialect

    Public Overrides Function SelectStatement(ByVal selectExpr As String, ByVal fromExpr As String, ByVal whereExpr As String, ByVal groupExpr As String, ByVal havingExpr As String, ByVal orderExpr As String) As String
        ' Every clause except the where expression is discarded, so the result is just the filter
        ' condition, or empty when there is none.
        Return whereExpr
    End Function

    ''' <summary>
    ''' Copies only the column name into a new metadata object; no other DataColumn property is
    ''' carried over.
    ''' </summary>
    Public Shared Function MetaDataObject(ByVal dc As System.Data.DataColumn) As AnsiMetaDataObject
        Dim o As New AnsiMetaDataObject
        o.Column = dc.ColumnName
        Return o
    End Function

End Class
