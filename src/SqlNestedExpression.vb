''' <summary>
''' Wraps one inner expression to form unary predicates and string functions. NestedSqlExpression
''' holds that expression, renders it unchanged by default and deep-copies it on Clone. Most
''' subclasses render the inner text first and pass it to a dialect method for is null, is not null,
''' ascii pattern, upper, lower or trim, while SqlNotExpression writes its "not (...)" text itself.
''' The four function wrappers also report a fixed suffix through IColumnNameFunctionSuffix, and
''' each class gives a readable debug form.
''' </summary>
Public Class SqlIsNullExpression
    Inherits NestedSqlExpression

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal exp As SqlExpression)
        MyBase.new()
        InnerExpression = exp
    End Sub

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        Return stmt.Dialect.IsNull(InnerExpression.ToString(stmt))
    End Function

End Class

Public Class SqlIsNotNullExpression
    Inherits NestedSqlExpression

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal exp As SqlExpression)
        MyBase.new()
        InnerExpression = exp
    End Sub


    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        Return stmt.Dialect.IsNotNull(InnerExpression.ToString(stmt))
    End Function

End Class

Public MustInherit Class NestedSqlExpression
    Inherits SqlExpression


    ''' <summary>
    ''' Nothing until a constructor or caller sets it; every ToString and Clone dereferences it.
    ''' </summary>
    Private _innerExpression As SqlExpression

    Public Property InnerExpression() As SqlExpression
        Get
            Return _innerExpression
        End Get
        Set(ByVal Value As SqlExpression)
            _innerExpression = Value
        End Set
    End Property


    Protected Sub New()
        MyBase.new()
    End Sub

    Protected Sub New(ByVal innerExpression As SqlExpression)
        ' Of the subclasses in this file, only SqlNotExpression uses this overload; the others
        ' call the parameterless constructor and then set InnerExpression.
        Me.InnerExpression = innerExpression
    End Sub

    Public Overrides Function ToString() As String
        ' The default debug form is bracketed: an inner "x" gives "(x)".
        Return "(" & InnerExpression.ToString & ")"
    End Function

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        ' The default SQL form adds nothing, so a subclass that does not override it renders as
        ' its inner expression alone.
        Return InnerExpression.ToString(stmt)
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies fields shallowly, so subclass fields such as
        ' SqlBetweenExpression's bounds or SqlInExpression's TestExpressions list stay shared with
        ' the original; only InnerExpression is replaced by a deep copy.
        Dim copy As NestedSqlExpression = CType(MyBase.MemberwiseClone, NestedSqlExpression)
        copy.InnerExpression = CType(InnerExpression.Clone, SqlExpression)
        Return copy
    End Function

End Class


Public Class SqlNotExpression
    Inherits NestedSqlExpression

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal innerExpression As SqlExpression)
        MyBase.New(innerExpression)
    End Sub

    Public Overrides Function ToString() As String
        Return "not (" & InnerExpression.ToString & ")"
    End Function

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        ' The brackets are written here, not by the dialect, so every dialect gets the same form:
        ' an inner "a = 1" gives "not (a = 1)".
        Return "not (" & InnerExpression.ToString(stmt) & ")"
    End Function

End Class

Public Class AsciiPatternSqlExpression
    Inherits NestedSqlExpression
    Implements IColumnNameFunctionSuffix

    <Obsolete("Just for XML serialization")> _
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal md As SqlMetaDataExpression)
        MyBase.New()
        ' The typed constructors accept only a metadata expression, though the property itself
        ' takes any expression.
        InnerExpression = md
    End Sub

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        Return stmt.Dialect.AsciiPatternSql(InnerExpression.ToString(stmt))
    End Function


    Public Overrides Function ToString() As String
        Return "AsciiPattern(" & InnerExpression.ToString & ")"
    End Function


    Public Function Suffix() As String Implements IColumnNameFunctionSuffix.Suffix
        ' Each wrapper has a fixed suffix: "AsciiPattern", "ToUpper", "ToLower" or "Trim". These
        ' do not always match the debug text, which reads "Upper(" and "Lower(".
        Return "AsciiPattern"
    End Function

End Class

Public Class StringToUpperSqlExpression
    Inherits NestedSqlExpression
    Implements IColumnNameFunctionSuffix

    <Obsolete("Just for XML serialization")> _
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal md As SqlMetaDataExpression)
        MyBase.New()
        InnerExpression = md
    End Sub

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        ' The inner column is rendered first, and the dialect wraps that text in its upper-case
        ' function.
        Return stmt.Dialect.ToUpperSql(InnerExpression.ToString(stmt))
    End Function


    Public Overrides Function ToString() As String
        Return "Upper(" & InnerExpression.ToString & ")"
    End Function


    Public Function Suffix() As String _
        Implements IColumnNameFunctionSuffix.Suffix
        Return "ToUpper"
    End Function

End Class

Public Class StringToLowerSqlExpression
    Inherits NestedSqlExpression
    Implements IColumnNameFunctionSuffix

    <Obsolete("Just for XML serialization")> _
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal md As SqlMetaDataExpression)
        MyBase.New()
        InnerExpression = md
    End Sub

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        ' As with upper-casing, the dialect decides the lower-case function's syntax.
        Return stmt.Dialect.ToLowerSql(InnerExpression.ToString(stmt))
    End Function


    Public Overrides Function ToString() As String
        Return "Lower(" & InnerExpression.ToString & ")"
    End Function

    Public Function Suffix() As String Implements IColumnNameFunctionSuffix.Suffix
        Return "ToLower"
    End Function

End Class

Public Class StringTrimSqlExpression
    Inherits NestedSqlExpression
    Implements IColumnNameFunctionSuffix

    <Obsolete("Just for XML serialization")> _
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal md As SqlMetaDataExpression)
        MyBase.New()
        InnerExpression = md
    End Sub

    Public Overrides Function ToString(ByVal stmt As SqlStatement) As String
        ' Which characters are trimmed depends on the dialect's trim function.
        Return stmt.Dialect.TrimSql(InnerExpression.ToString(stmt))
    End Function


    Public Overrides Function ToString() As String
        Return "Trim(" & InnerExpression.ToString & ")"
    End Function


    Public Function Suffix() As String Implements IColumnNameFunctionSuffix.Suffix
        Return "Trim"
    End Function

End Class
