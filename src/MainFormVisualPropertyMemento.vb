''' <summary>
''' The main window's place on the desktop: its normal size and location plus whether it was
''' maximized. Stored and looked up under FixedIdentifier, so setting Identifier is ignored.
''' </summary>
Public Class MainFormVisualPropertyMemento
    Inherits ControlVisualPropertyMemento

    Public Const FixedIdentifier As String = "MAIN\MainForm"

    ''' <summary>
    ''' Normal or Maximized. A minimized window is stored as Normal, so the program never comes
    ''' back as an icon.
    ''' </summary>
    Public WindowState As FormWindowState = FormWindowState.Normal

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Records the normal bounds even while the window is maximized or minimized, so restoring
    ''' and then un-maximizing gives the size the user last chose.
    ''' </summary>
    Public Sub New(ByVal f As MainForm)
        Me.New()
        Dim bounds As Rectangle
        If f.WindowState = FormWindowState.Normal Then
            bounds = f.Bounds
        Else
            bounds = f.RestoreBounds
        End If
        Me.Size = bounds.Size
        Me.Location = bounds.Location
        Me.Visible = True
        If f.WindowState = FormWindowState.Maximized Then
            Me.WindowState = FormWindowState.Maximized
        End If
    End Sub

    Public Overrides Property Identifier() As String
        Get
            Return FixedIdentifier
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' Reads from the default user properties; Nothing when no layout has been saved yet.
    ''' </summary>
    Public Shared Function GetMemento() As MainFormVisualPropertyMemento
        Return TryCast(UserVisualProperties.DefaultProperties.VisualProperties.GetMemento(FixedIdentifier), MainFormVisualPropertyMemento)
    End Function

    ''' <summary>
    ''' The window is already shown when the layout is restored. It goes back to Normal, takes the
    ''' stored bounds, then the stored state. Bounds that no longer touch any screen (a monitor was
    ''' removed) are skipped, and a size below the window's minimum is ignored.
    ''' </summary>
    Public Overrides Sub SetState(ByVal c As Control)
        Dim f As Form = TryCast(c, Form)
        If f Is Nothing Then
            MyBase.SetState(c)
            Exit Sub
        End If

        Dim bounds As New Rectangle(Me.Location, Me.Size)
        Dim onScreen As Boolean
        For Each s As Screen In Screen.AllScreens
            If s.WorkingArea.IntersectsWith(bounds) Then
                onScreen = True
                Exit For
            End If
        Next

        If f.WindowState <> FormWindowState.Normal Then f.WindowState = FormWindowState.Normal
        If onScreen AndAlso bounds.Width >= f.MinimumSize.Width AndAlso bounds.Height >= f.MinimumSize.Height _
                AndAlso bounds.Width > 0 AndAlso bounds.Height > 0 Then
            f.StartPosition = FormStartPosition.Manual
            f.Bounds = bounds
        End If
        If Me.WindowState = FormWindowState.Maximized Then
            f.WindowState = FormWindowState.Maximized
        End If
    End Sub

End Class
