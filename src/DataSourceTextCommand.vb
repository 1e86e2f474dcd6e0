''' <summary>
''' The "Data Source Command": SQL text as the user wrote it, run through the data source's
''' DataAccessFactory.
''' </summary>
Public Class DataSourceTextCommand
    Inherits DataSourceCommandBase
    Implements IRepositoryObjectExecutable

    Public CommandText As String

    Sub New()
    End Sub

    Sub New(ByVal ds As DataSource)
        MyBase.New(ds)
    End Sub

    Sub New(ByVal ds As DataSource, ByVal commandText As String)
        MyBase.New(ds)
        Me.CommandText = commandText
        ' A long text is shortened: 80 characters become the first 57 plus "...".
        Description = DefaultDescription(commandText)
    End Sub

    Public Overrides Sub Execute()
        Try
            ErrorText = Nothing
            InnerResultObject = Nothing
            ResultHandle = Nothing
            ' Unlike the base Execute, the raw text goes straight to the AccessFactory with no
            ' SqlStatement.
            Dim acc As DataAccessFactory = DataSource.AccessFactory
            ExecutionStart = Now
            Dim ds As DataSet = acc.ExecuteCommand(CommandText)
            ExecutionEnd = Now
            keepResult(acc, CommandText, ds)
        Catch ex As Exception
            ' ExecutionEnd is set on failure too, so the times still bracket the failed run.
            ExecutionEnd = Now
            ErrorText = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' The text is run as written; only the data source is mapped.
    ''' </summary>
    Public Function CloneAndExecute(ByVal context As RepositoryObjectExecutionContext) As RepositoryObject Implements IRepositoryObjectExecutable.CloneAndExecute
        Dim cmd As DataSourceTextCommand = Me.Clone()
        ' The original-to-clone pair is recorded in the context before the clone runs.
        context.AddClonedObject(New RepositoryObjectHandle(Me), New RepositoryObjectHandle(cmd))
        Dim mapping As DataSourceMapping = RepositoryObjectMappingHelper.FindMatchingSource(DataSource, context.DataSourceMappings)
        ' With no matching mapping, the clone keeps the original DataSource.
        If mapping IsNot Nothing Then cmd.DataSource = mapping.Target
        cmd.Description = context.DescriptionMapping(Me)
        cmd.Execute()
        ' This persists even after a failed run, so ErrorText is stored.
        cmd.Persist()
        Return cmd
    End Function
End Class
