<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RepositoryObjectEncryptionSettingsPropertiesUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PassphraseLabel = New System.Windows.Forms.Label
        Me.PassphraseListView = New System.Windows.Forms.ListView
        Me.PassphraseColumnHeader = New System.Windows.Forms.ColumnHeader
        Me.OwnerColumnHeader = New System.Windows.Forms.ColumnHeader
        Me.CypherLabel = New System.Windows.Forms.Label
        Me.CypherComboBox = New System.Windows.Forms.ComboBox
        Me.VerifyButton = New System.Windows.Forms.Button
        Me.AddPassphraseButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'PassphraseLabel
        '
        Me.PassphraseLabel.Location = New System.Drawing.Point(0, 0)
        Me.PassphraseLabel.Name = "PassphraseLabel"
        Me.PassphraseLabel.Size = New System.Drawing.Size(248, 18)
        Me.PassphraseLabel.TabIndex = 0
        Me.PassphraseLabel.Text = "Encrypt with passphrase"
        '
        'PassphraseListView
        '
        Me.PassphraseListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PassphraseListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.PassphraseColumnHeader, Me.OwnerColumnHeader})
        Me.PassphraseListView.FullRowSelect = True
        Me.PassphraseListView.HideSelection = False
        Me.PassphraseListView.Location = New System.Drawing.Point(0, 20)
        Me.PassphraseListView.MultiSelect = False
        Me.PassphraseListView.Name = "PassphraseListView"
        Me.PassphraseListView.Size = New System.Drawing.Size(512, 172)
        Me.PassphraseListView.TabIndex = 1
        Me.PassphraseListView.UseCompatibleStateImageBehavior = False
        Me.PassphraseListView.View = System.Windows.Forms.View.Details
        '
        'PassphraseColumnHeader
        '
        Me.PassphraseColumnHeader.Text = "Passphrase"
        Me.PassphraseColumnHeader.Width = 300
        '
        'OwnerColumnHeader
        '
        Me.OwnerColumnHeader.Text = "Owner"
        Me.OwnerColumnHeader.Width = 150
        '
        'CypherLabel
        '
        Me.CypherLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CypherLabel.Location = New System.Drawing.Point(0, 204)
        Me.CypherLabel.Name = "CypherLabel"
        Me.CypherLabel.Size = New System.Drawing.Size(48, 18)
        Me.CypherLabel.TabIndex = 2
        Me.CypherLabel.Text = "Cypher"
        '
        'CypherComboBox
        '
        Me.CypherComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CypherComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CypherComboBox.Location = New System.Drawing.Point(52, 200)
        Me.CypherComboBox.Name = "CypherComboBox"
        Me.CypherComboBox.Size = New System.Drawing.Size(120, 21)
        Me.CypherComboBox.TabIndex = 3
        '
        'VerifyButton
        '
        Me.VerifyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VerifyButton.Location = New System.Drawing.Point(304, 199)
        Me.VerifyButton.Name = "VerifyButton"
        Me.VerifyButton.Size = New System.Drawing.Size(88, 23)
        Me.VerifyButton.TabIndex = 4
        Me.VerifyButton.Text = "Verify..."
        '
        'AddPassphraseButton
        '
        Me.AddPassphraseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddPassphraseButton.Location = New System.Drawing.Point(398, 199)
        Me.AddPassphraseButton.Name = "AddPassphraseButton"
        Me.AddPassphraseButton.Size = New System.Drawing.Size(114, 23)
        Me.AddPassphraseButton.TabIndex = 5
        Me.AddPassphraseButton.Text = "Add a passphrase..."
        '
        'RepositoryObjectEncryptionSettingsPropertiesUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.AddPassphraseButton)
        Me.Controls.Add(Me.VerifyButton)
        Me.Controls.Add(Me.CypherComboBox)
        Me.Controls.Add(Me.CypherLabel)
        Me.Controls.Add(Me.PassphraseListView)
        Me.Controls.Add(Me.PassphraseLabel)
        Me.Name = "RepositoryObjectEncryptionSettingsPropertiesUserControl"
        Me.Size = New System.Drawing.Size(512, 226)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PassphraseLabel As System.Windows.Forms.Label
    Friend WithEvents PassphraseListView As System.Windows.Forms.ListView
    Friend WithEvents PassphraseColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents OwnerColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents CypherLabel As System.Windows.Forms.Label
    Friend WithEvents CypherComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents VerifyButton As System.Windows.Forms.Button
    Friend WithEvents AddPassphraseButton As System.Windows.Forms.Button

End Class
