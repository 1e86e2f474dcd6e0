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
        Dim t As Thread = Nothing
        Try
            t = New Thread(ts)
            SyncLock _executingThreads
                _executingThreads.Add(t)
            End SyncLock
            ts.Invoke()
            c.Invoke(d)
        Catch ex As Exception
            ' An exception from ts or d is logged and rethrown; the removal below still runs.
            TraceLog.Log(ex)
            Throw
        Finally
            SyncLock _executingThreads
                _executingThreads.Remove(t)
            End SyncLock
        End Try
    End Sub
    Public Delegate Sub SimpleSubDelegate()
    ''' <summary>
    ''' Returns a read-only wrapper around a copy of the list taken under the lock.
    ''' </summary>
    Public Function ExecutingThreads() As ReadOnlyCollection(Of Thread)
        SyncLock _executingThreads
            Return New List(Of Thread)(_executingThreads).AsReadOnly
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
