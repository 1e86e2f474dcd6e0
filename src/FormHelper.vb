Public Class FormHelper


#Region "static"
    ''' <summary>
    ''' Runs method on c's UI thread from a worker thread. When the user has closed c meanwhile,
    ''' Invoke throws and the call is only logged: there is nothing left to update.
    ''' </summary>
    Public Shared Sub InvokeUnlessClosed(ByVal c As Control, ByVal method As [Delegate], ByVal ParamArray args() As Object)
        Try
            c.Invoke(method, args)
        Catch ex As InvalidOperationException
            TraceLog.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' True only if every child really closed. A child that cancels its closing stays open and
    ''' makes the result False.
    ''' </summary>
    Public Shared Function CloseMdiChildren(ByVal mdiParent As Form) As Boolean
        For Each child As Form In mdiParent.MdiChildren
            child.Close()
        Next

        Return mdiParent.MdiChildren.GetLength(0) = 0
    End Function

    ''' <summary>
    ''' Walks up the Parent chain, counting c itself. Returns Nothing when no Form is found.
    ''' </summary>
    Public Shared Function FindParentForm(ByVal c As Control) As Form
        Do While c IsNot Nothing
            If TypeOf c Is Form Then
                Return DirectCast(c, Form)
            End If
            c = c.Parent
        Loop

        Return Nothing
    End Function

    ''' <summary>
    ''' Copies layout only. If Dock is not None, it overrides the copied size and location.
    ''' </summary>
    Public Shared Sub StackControl(ByVal template As Control, ByVal makeSame As Control)
        makeSame.Size = template.Size
        makeSame.Location = template.Location
        makeSame.Anchor = template.Anchor
        makeSame.Dock = template.Dock
    End Sub


    ''' <summary>
    ''' Pinning both limits to the current size stops the user resizing the form.
    ''' </summary>
    Public Shared Sub LockSize(ByVal f As Form)
        f.MinimumSize = f.Size
        f.MaximumSize = f.Size
    End Sub

    ''' <summary>
    ''' Controls are collected first, because removing from Controls while enumerating it breaks the
    ''' loop. Removed controls are not disposed.
    ''' </summary>
    Public Shared Sub RemoveAllControlsExcept(ByVal parent As Control, ByVal goldenChild As Control)
        Dim lst As New Generic.List(Of Control)

        Dim c As Control
        For Each c In parent.Controls
            If c IsNot goldenChild Then
                lst.Add(c)
            End If
        Next

        For Each c In lst
            parent.Controls.Remove(c)
        Next
    End Sub

    Public Shared Sub ResizeParentForm(ByVal f As Form, ByVal client As Control)
        '   trickly, any bounding issues rule this approach out, but it is accurate
        '   if the client coordinate is _top left.
        Dim siz As Size = client.Size + f.Size - f.DisplayRectangle.Size
        ' f.Size minus DisplayRectangle.Size is the border and caption overhead. A 300x200 form
        ' showing 284x162, with a 400x300 client, becomes 416x338.
        f.Size = siz

    End Sub

    Public Shared Sub ResizeParentForm(ByVal f As Form, ByVal formUCArea As Control, ByVal client As Control)
        ' Same overhead calculation, measured against formUCArea instead of DisplayRectangle.
        Dim siz As Size = client.Size + f.Size - formUCArea.Size
        f.Size = siz
    End Sub

#End Region

#Region "instance"

    ''' <summary>
    ''' Acts only on direct children. Records which ones were enabled, so controls already disabled
    ''' stay disabled when re-enabled later.
    ''' </summary>
    Public Sub DisableEnabledControls(ByVal c As Control)
        _disabled = New ArrayList
        _changedCursor = New ArrayList
        'disable all the children and set their cursor to waiting
        Dim cc As Control

        For Each cc In c.Controls
            If cc.Enabled Then
                _disabled.Add(cc)
                cc.Enabled = False
            End If
            _changedCursor.Add(cc)
            cc.Cursor = Cursors.WaitCursor

        Next
    End Sub

    ''' <summary>
    ''' Call only after DisableEnabledControls on the same instance. The cursor goes to Arrow, not
    ''' to whatever it was before.
    ''' </summary>
    Public Sub ReEnableDisableControls()
        For Each cc As Control In _disabled
            cc.Enabled = True
        Next
        For Each cc As Control In _changedCursor
            cc.Cursor = Cursors.Arrow
        Next
    End Sub


    ''' <summary>
    ''' A minimized form is restored first, since BringToFront alone leaves it minimized.
    ''' </summary>
    Public Shared Sub BringToFrontAndMakeTheDamnThingVisible(ByVal f As Form)
        If f.WindowState = FormWindowState.Minimized Then
            f.WindowState = FormWindowState.Normal
        End If

        f.BringToFront()
    End Sub

    Private _disabled As New ArrayList
    Private _changedCursor As ArrayList

    Public Shared Sub CenterFormInCurrentScreen(ByVal f As Form)
        Try
            Dim scr As Screen = Screen.FromControl(f)
            ' Integer division: a working area 1920 wide and a form 800 wide give Left 560 past the
            ' area's left edge. Any exception is swallowed.
            f.Left = scr.WorkingArea.Left + (scr.WorkingArea.Width - f.Width) \ 2
            f.Top = scr.WorkingArea.Top + (scr.WorkingArea.Height - f.Height) \ 2
        Catch ex As Exception
            '   eat it
        End Try
    End Sub

    ''' <summary>
    ''' Pulls the right and bottom edges inside the MdiClient area, then clamps to 0 so an oversized
    ''' form keeps its top-left corner visible. In an area 800 wide, a form 300 wide at X 600 moves
    ''' to X 500. A form 900 wide ends at X 0.
    ''' </summary>
    Public Shared Sub MoveFormIfItOverhangsMDIParent(ByVal f As Form)
        Dim pt As Point = f.Location
        If f IsNot Nothing AndAlso f.MdiParent IsNot Nothing Then
            Dim sz As Size = (FormHelper.MDIClient(f.MdiParent)).ClientRectangle.Size
            If f.Size.Width + f.Location.X > sz.Width Then
                pt.X = sz.Width - f.Width
            End If
            If f.Size.Height + f.Location.Y > sz.Height Then
                pt.Y = sz.Height - f.Height
            End If

            If pt.X < 0 Then
                pt.X = 0
            End If
            If pt.Y < 0 Then
                pt.Y = 0
            End If
        End If

        ' Location is assigned only when it changed, which avoids a needless move.
        If (pt <> f.Location) Then
            f.Location = pt
        End If
    End Sub

    ' what gets passed is the actual mdi form, not its parent.
    Public Shared Function MDIClient(ByVal mdiForm As Form) As System.Windows.Forms.Control
        ' Searches only direct controls. Returns Nothing if the form is not an MDI container.
        For Each c As Control In mdiForm.Controls
            If TypeOf c Is MdiClient Then
                Return c
            End If
        Next
        Return Nothing
    End Function
#End Region

End Class
