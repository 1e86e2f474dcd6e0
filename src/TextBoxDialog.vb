''' <summary>
''' Asks for one line of text. The title says what is asked for; the box starts with the initial
''' value selected, so typing replaces it. Value holds the text when ShowDialog returns OK.
''' </summary>
Partial Public Class TextBoxDialog

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal title As String, ByVal initialValue As String)
        Me.New()
        Me.Text = title
        Me.Value = initialValue
    End Sub

    Public Property Value() As String
        Get
            Return ValueTextBox.Text
        End Get
        Set(ByVal newValue As String)
            ValueTextBox.Text = newValue
        End Set
    End Property

    Private Sub TextBoxDialog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ValueTextBox.Focus()
        ValueTextBox.SelectAll()
    End Sub

End Class
