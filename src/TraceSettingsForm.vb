Partial Public Class TraceSettingsForm

    ''' <summary>
    ''' Shared, so the active file listener and its name outlive this dialog and are shown again
    ''' the next time it opens.
    ''' </summary>
    Private Shared _logFile As Diagnostics.TraceListener
    Private Shared _logFilename As String

#Region " Declarations "

    Private _userPropertiesFormShapeName As String = "TraceSettingsForm"

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub TraceFilenameButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TraceFilenameButton.Click
        With Me.TraceFilenameSaveFileDialog
            .Title = "Log file"
            .Filter = "Log file (*.log)|*.log|Text file (*.txt)" + _
                "|*.txt|All files (*.*)|*.*"
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Update the trace file name and mark the checkbox
                Me.TraceFilenameTextBox.Text = .FileName
                ' Choosing a file implies logging to it.
                Me.TraceToFileCheckBox.Checked = True
            End If
        End With
    End Sub

#Region " Private functions "

    Private Sub TraceSettingsForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' populate the list of available log levels, highlight the current log level
        populateTraceDetailList()

        ' check if currently logging to a file
        populateLogFile()

        ' set the default filename - In userProfileFolder, filename "Replay" + todayInyyyyMMdd + ".log"
        If TraceSettingsForm._logFile Is Nothing Then
            ' This only runs when no file is being logged, so it never replaces the name
            ' populateLogFile just set. The name has the form Replay plus the yyyyMMdd date
            ' plus .log, in the Personal folder.
            Me.TraceFilenameTextBox.Text = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), _
            "Replay" + Now.ToString("yyyyMMdd") + ".log")
        End If
    End Sub

    Private Sub populateLogFile()
        If Not TraceSettingsForm._logFile Is Nothing Then
            Me.TraceToFileCheckBox.Checked = True
            Me.TraceFilenameTextBox.Text = TraceSettingsForm._logFilename
        End If
    End Sub

    ''' <summary>
    ''' The list index is used as the enum value. Enum.GetNames lists names in value order, so
    ''' this only holds while TraceDetailLevel values run 0, 1, 2 and so on without gaps.
    ''' </summary>
    Private Sub selectCurrentTraceLevel()
        ' select the current trace level
        Me.TraceDetailListBox.SelectedIndex = CType(TraceLog.TraceDetail, Int32)
    End Sub

    Private Sub populateTraceDetailList()
        ' add the trace levels to the list
        Me.TraceDetailListBox.BeginUpdate()
        Me.TraceDetailListBox.Items.Clear()
        Dim traceLevel As String
        For Each traceLevel In [Enum].GetNames(GetType(TraceLog.TraceDetailLevel))
            Me.TraceDetailListBox.Items.Add(traceLevel)
        Next
        Me.TraceDetailListBox.EndUpdate()

        ' reselect the current traceLevel
        selectCurrentTraceLevel()
    End Sub

    Private Sub FormCancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FormCancelButton.Click
        Me.Close()
    End Sub

    Private Sub FormOKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FormOKButton.Click
        ' update the log level
        Try
            ' remove the existing logfile
            TraceLog.RemoveListener(TraceSettingsForm._logFile)
            ' The references are cleared before any new listener is added, so an unchecked box
            ' leaves no file listener behind.
            clearLogFileVars()

            ' add logging to a file?
            If Me.TraceToFileCheckBox.Checked Then
                TraceSettingsForm._logFilename = Me.TraceFilenameTextBox.Text
                TraceSettingsForm._logFile = New Diagnostics.TextWriterTraceListener(TraceSettingsForm._logFilename)
                TraceLog.AddListener(TraceSettingsForm._logFile)
            End If

            ' Names in the list came from GetNames, so parsing the selected name returns the
            ' matching level. If nothing is selected, the exception is caught here, the level
            ' stays as it was, and the file change above still stands.
            TraceLog.TraceDetail = _
                CType([Enum].Parse(GetType(TraceLog.TraceDetailLevel), Me.TraceDetailListBox.SelectedItem.ToString), TraceLog.TraceDetailLevel)

            If Me.TraceToWindowCheckBox.Checked Then
                ' open a logging window and display the current log 
                newLoggingWindow()
            End If
        Catch ex As Exception
        Finally
            ' The dialog closes whether or not a step above failed.
            Me.Close()
        End Try
    End Sub

    Private Sub clearLogFileVars()
        TraceSettingsForm._logFile = Nothing
        Replay.TraceSettingsForm._logFilename = Nothing
    End Sub

    Private Sub newLoggingWindow()
        Dim loggingForm As New Replay.TraceOutputForm
        loggingForm.Show()
    End Sub
#End Region

#Region " Events "

    Private Sub StopAllTracesButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StopAllTracesButton.Click
        ' Remove all Trace Listeners
        TraceLog.ClearAllListeners()

        Replay.TraceOutputForm.closeTraceWindows()
        ' This keeps the next dialog from showing a file whose listener was removed.
        clearLogFileVars()
        Me.Close()
    End Sub


    Private Sub TraceSettingsForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub

#End Region

End Class
