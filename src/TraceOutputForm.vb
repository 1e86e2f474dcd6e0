''' <summary>
''' A window that shows the trace as it is written. Each window adds its own listener to TraceLog
''' when it is created and removes it when it closes, so it shows what is logged from then on, at
''' the level TraceLog.TraceDetail allows.
''' </summary>
Partial Public Class TraceOutputForm

    ''' <summary>
    ''' Past this many characters the oldest half of the text is dropped, so a long session cannot
    ''' grow the box without limit.
    ''' </summary>
    Private Const MaxTextLength As Integer = 500000

    ''' <summary>
    ''' Every open trace window, for closeTraceWindows. Locked on itself, because windows may be
    ''' closed from any thread.
    ''' </summary>
    Private Shared _openWindows As New List(Of TraceOutputForm)

    Private _listener As OutputListener

    ''' <summary>
    ''' Text written before the window has a handle, or between two updates of the box.
    ''' </summary>
    Private ReadOnly _pending As New System.Text.StringBuilder
    Private _flushQueued As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        SyncLock _openWindows
            _openWindows.Add(Me)
        End SyncLock
        _listener = New OutputListener(Me)
        TraceLog.AddListener(_listener)
    End Sub

    ''' <summary>
    ''' Closes every open trace window, on its own thread. Their listeners go with them.
    ''' </summary>
    Public Shared Sub closeTraceWindows()
        Dim windows As TraceOutputForm()
        SyncLock _openWindows
            windows = _openWindows.ToArray
        End SyncLock
        For Each f As TraceOutputForm In windows
            Try
                If f.IsDisposed Then Continue For
                If f.InvokeRequired Then
                    f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                Else
                    f.Close()
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

#Region " Writing "

    ''' <summary>
    ''' Called by the listener on whatever thread wrote the trace. The text is queued and the box
    ''' is updated on the window's own thread.
    ''' </summary>
    Private Sub Append(ByVal text As String)
        Dim queue As Boolean
        SyncLock _pending
            _pending.Append(text)
            If Not _flushQueued AndAlso IsHandleCreated AndAlso Not IsDisposed Then
                _flushQueued = True
                queue = True
            End If
        End SyncLock
        If queue Then
            Try
                BeginInvoke(New MethodInvoker(AddressOf flushPending))
            Catch ex As Exception
                ' The window is closing; the text is dropped with it.
            End Try
        End If
    End Sub

    Private Sub flushPending()
        Dim text As String
        SyncLock _pending
            text = _pending.ToString
            _pending.Length = 0
            _flushQueued = False
        End SyncLock
        If text.Length = 0 OrElse TraceTextBox.IsDisposed Then Exit Sub

        If TraceTextBox.TextLength + text.Length > MaxTextLength Then
            Dim keep As String = TraceTextBox.Text
            keep = keep.Substring(keep.Length \ 2)
            TraceTextBox.Text = keep
        End If
        ' AppendText leaves the caret at the end, so the box follows the newest line.
        TraceTextBox.AppendText(text)
    End Sub

    Private Sub TraceOutputForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Shows anything written between construction and the handle being created.
        flushPending()
    End Sub

#End Region

    Private Sub TraceOutputForm_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        Try
            TraceLog.RemoveListener(_listener)
        Catch ex As Exception
        End Try
        SyncLock _openWindows
            _openWindows.Remove(Me)
        End SyncLock
    End Sub

    Private Sub CopyMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyMenuItem.Click
        Try
            If TraceTextBox.TextLength > 0 Then Clipboard.SetDataObject(TraceTextBox.Text, True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ClearMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearMenuItem.Click
        TraceTextBox.Clear()
    End Sub

    ''' <summary>
    ''' The window's own listener. After the window closes it writes nothing.
    ''' </summary>
    Private Class OutputListener
        Inherits TraceListener

        Private _form As TraceOutputForm

        Public Sub New(ByVal f As TraceOutputForm)
            MyBase.New("TraceOutputForm")
            _form = f
        End Sub

        Public Overrides Sub Write(ByVal message As String)
            Dim f As TraceOutputForm = _form
            If f IsNot Nothing Then f.Append(message)
        End Sub

        Public Overrides Sub WriteLine(ByVal message As String)
            Write(message & Environment.NewLine)
        End Sub

        Public Overrides Sub Close()
            _form = Nothing
            MyBase.Close()
        End Sub
    End Class

End Class
