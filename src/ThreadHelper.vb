Imports System.Collections.ObjectModel
Imports System.Threading
Imports System.Windows.Forms

<Obsolete("Never got completed....")> _
Public Class ThreadHelper
    Private Shared _executingThreads As New List(Of Thread)
    ''' <summary>
    ''' ts and d both run on the calling thread. The Thread object is only added to the list and
    ''' removed again, and c.Invoke waits for d on c's thread.
    ''' </summary>
    Public Shared Sub StartThread(ByVal ts As ThreadStart, ByVal c As Control, ByVal d As [Delegate])
        Try
            Dim t As New Thread(ts)
            SyncLock _executingThreads
                _executingThreads.Add(t)
            End SyncLock
            ts.Invoke()
            c.Invoke(d)
            SyncLock _executingThreads
                _executingThreads.Remove(t)
            End SyncLock
        Catch ex As Exception
            ' An exception from ts or d skips the removal above and is logged, not rethrown.
            TraceLog.Log(ex)
        End Try
    End Sub
    Public Delegate Sub SimpleSubDelegate()
    ''' <summary>
    ''' AsReadOnly wraps the live list rather than copying it.
    ''' </summary>
    Public Function ExecutingThreads() As ReadOnlyCollection(Of Thread)
        SyncLock _executingThreads
            Return _executingThreads.AsReadOnly
        End SyncLock
    End Function
End Class

<Obsolete("Never got completed....")> _
Public Class ThreadWrapper
    Public Thread As Thread
    Public ThreadStartDelegate As ThreadStart
    Public ThreadEndGUIDelegate As ThreadStart
    Public Sub New()
    End Sub
End Class
