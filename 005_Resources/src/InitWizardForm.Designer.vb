<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InitWizardForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtImageFolder = New FocusTextBox()
        Me.btnImageFolder = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtRegistFolder = New FocusTextBox()
        Me.btnRegistFolder = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "スキャン画像の保存先フォルダー"
        '
        'txtImageFolder
        '
        Me.txtImageFolder.Location = New System.Drawing.Point(12, 40)
        Me.txtImageFolder.Name = "txtImageFolder"
        Me.txtImageFolder.Size = New System.Drawing.Size(400, 23)
        Me.txtImageFolder.TabIndex = 1
        '
        'btnImageFolder
        '
        Me.btnImageFolder.Location = New System.Drawing.Point(418, 38)
        Me.btnImageFolder.Name = "btnImageFolder"
        Me.btnImageFolder.Size = New System.Drawing.Size(60, 27)
        Me.btnImageFolder.TabIndex = 2
        Me.btnImageFolder.Text = "参照..."
        Me.btnImageFolder.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "証憑の保存フォルダー"
        '
        'txtRegistFolder
        '
        Me.txtRegistFolder.Location = New System.Drawing.Point(12, 105)
        Me.txtRegistFolder.Name = "txtRegistFolder"
        Me.txtRegistFolder.Size = New System.Drawing.Size(400, 23)
        Me.txtRegistFolder.TabIndex = 4
        '
        'btnRegistFolder
        '
        Me.btnRegistFolder.Location = New System.Drawing.Point(418, 103)
        Me.btnRegistFolder.Name = "btnRegistFolder"
        Me.btnRegistFolder.Size = New System.Drawing.Size(60, 27)
        Me.btnRegistFolder.TabIndex = 5
        Me.btnRegistFolder.Text = "参照..."
        Me.btnRegistFolder.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(272, 150)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 35)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(378, 150)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 35)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'InitWizardForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(490, 197)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnRegistFolder)
        Me.Controls.Add(Me.txtRegistFolder)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnImageFolder)
        Me.Controls.Add(Me.txtImageFolder)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InitWizardForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "環境設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtImageFolder As FocusTextBox
    Friend WithEvents btnImageFolder As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtRegistFolder As FocusTextBox
    Friend WithEvents btnRegistFolder As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
