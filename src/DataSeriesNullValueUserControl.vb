Imports C1.Win.C1Chart

Public Class DataSeriesNullValueUserControl

    Private _type As Type
    Private _value As Object

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Chains to New() so the designer controls exist before the type is stored.
    ''' </summary>
    Public Sub New(ByVal t As Type)
        Me.New()
        _type = t
    End Sub
    ''' <summary>
    ''' Only _value is set here; _type stays Nothing.
    ''' </summary>
    Public Sub New(ByVal o As Object)
        Me.New()
        _value = o
    End Sub


    Private Sub DataSeriesNullValueUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If _type Is GetType(Date) Then

        End If
    End Sub
End Class
