''' <summary>
''' The program's trace. Messages go to the System.Diagnostics.Trace listeners (a log file, the
''' trace windows), each one only when its level is at or below TraceDetail, so with the default
''' Silent level nothing is written.
''' </summary>
Public Class TraceLog

    ''' <summary>
    ''' Ordered from the least to the most detail. TraceSettingsForm uses the values as list
    ''' indexes, so they must run 0, 1, 2 without gaps.
    ''' </summary>
    Public Enum TraceDetailLevel
        Silent
        Brief
        Trace
    End Enum

    Public Enum TraceEntry
        Information
        Warning
        Failure
    End Enum

    Private Shared _traceDetail As TraceDetailLevel = TraceDetailLevel.Silent

    ''' <summary>
    ''' Listeners are flushed after every write, so a log file is complete even if the program
    ''' ends abruptly.
    ''' </summary>
    Shared Sub New()
        System.Diagnostics.Trace.AutoFlush = True
    End Sub

    Public Shared Property TraceDetail() As TraceDetailLevel
        Get
            Return _traceDetail
        End Get
        Set(ByVal Value As TraceDetailLevel)
            _traceDetail = Value
        End Set
    End Property

#Region " Logging "

    ''' <summary>
    ''' Exceptions are logged at Brief level, with their stack and inner exceptions.
    ''' </summary>
    Public Shared Sub Log(ByVal ex As Exception)
        If ex Is Nothing Then Exit Sub
        write(TraceEntry.Failure, TraceDetailLevel.Brief, ex.ToString)
    End Sub

    Public Shared Sub Log(ByVal ex As Exception, ByVal message As String)
        If ex Is Nothing Then
            write(TraceEntry.Failure, TraceDetailLevel.Brief, message)
        Else
            write(TraceEntry.Failure, TraceDetailLevel.Brief, message & Environment.NewLine & ex.ToString)
        End If
    End Sub

    Public Shared Sub Log(ByVal level As TraceDetailLevel, ByVal message As String)
        write(TraceEntry.Information, level, message)
    End Sub

    Public Shared Sub Log(ByVal entry As TraceEntry, ByVal level As TraceDetailLevel, ByVal message As String)
        write(entry, level, message)
    End Sub

    Public Shared Sub LogTrace(ByVal message As String)
        write(TraceEntry.Information, TraceDetailLevel.Trace, message)
    End Sub

    Public Shared Sub LogError(ByVal message As String)
        write(TraceEntry.Failure, TraceDetailLevel.Brief, message)
    End Sub

    ''' <summary>
    ''' One line per message, for example "2024-05-01 14:03:22.125 [Warning] text". Logging is
    ''' called from Catch blocks everywhere, so it never throws. A Silent message is never written.
    ''' </summary>
    Private Shared Sub write(ByVal entry As TraceEntry, ByVal level As TraceDetailLevel, ByVal message As String)
        Try
            If level = TraceDetailLevel.Silent OrElse level > _traceDetail Then Exit Sub
            Dim line As String = String.Format("{0:yyyy-MM-dd HH:mm:ss.fff} [{1}] {2}", Now, entry, message)
            System.Diagnostics.Trace.WriteLine(line)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Listeners "

    Public Shared Sub AddListener(ByVal listener As TraceListener)
        If listener Is Nothing Then Exit Sub
        If Not System.Diagnostics.Trace.Listeners.Contains(listener) Then
            System.Diagnostics.Trace.Listeners.Add(listener)
        End If
    End Sub

    ''' <summary>
    ''' The listener is flushed and closed as well, so a log file is released. Nothing is ignored.
    ''' </summary>
    Public Shared Sub RemoveListener(ByVal listener As TraceListener)
        If listener Is Nothing Then Exit Sub
        System.Diagnostics.Trace.Listeners.Remove(listener)
        Try
            listener.Flush()
            listener.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stops all tracing: every listener, the default one included, is closed and removed.
    ''' </summary>
    Public Shared Sub ClearAllListeners()
        Dim all As New List(Of TraceListener)
        For Each l As TraceListener In System.Diagnostics.Trace.Listeners
            all.Add(l)
        Next
        For Each l As TraceListener In all
            RemoveListener(l)
        Next
    End Sub

#End Region

End Class
