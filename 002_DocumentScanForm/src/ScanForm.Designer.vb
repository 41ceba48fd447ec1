<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScanForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ScanForm))
        Me.picOriginImage = New System.Windows.Forms.PictureBox()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbCameraList = New FocusComboBox()
        Me.cmbResolutionList = New FocusComboBox()
        Me.gpbSnapShot = New System.Windows.Forms.GroupBox()
        Me.btnSnapShot = New UnFocusButton()
        Me.btnRestart = New UnFocusButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.picOriginImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.gpbSnapShot.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'picOriginImage
        '
        Me.picOriginImage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picOriginImage.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.picOriginImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picOriginImage.Location = New System.Drawing.Point(228, 4)
        Me.picOriginImage.Name = "picOriginImage"
        Me.picOriginImage.Size = New System.Drawing.Size(554, 408)
        Me.picOriginImage.TabIndex = 33
        Me.picOriginImage.TabStop = False
        '
        'btnStart
        '
        Me.btnStart.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnStart.Location = New System.Drawing.Point(111, 128)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(97, 31)
        Me.btnStart.TabIndex = 34
        Me.btnStart.Text = "開始(&S)"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "カメラ選択"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(5, 79)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 16)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "解像度"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btnStart)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cmbCameraList)
        Me.GroupBox1.Controls.Add(Me.cmbResolutionList)
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.GroupBox1.Location = New System.Drawing.Point(4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(218, 169)
        Me.GroupBox1.TabIndex = 42
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "使用カメラ選択"
        '
        'cmbCameraList
        '
        Me.cmbCameraList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCameraList.EnterNext = True
        Me.cmbCameraList.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbCameraList.FormattingEnabled = True
        Me.cmbCameraList.FoucusColor = System.Drawing.Color.LightGreen
        Me.cmbCameraList.Location = New System.Drawing.Point(8, 48)
        Me.cmbCameraList.Name = "cmbCameraList"
        Me.cmbCameraList.Size = New System.Drawing.Size(200, 24)
        Me.cmbCameraList.TabIndex = 37
        '
        'cmbResolutionList
        '
        Me.cmbResolutionList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbResolutionList.EnterNext = True
        Me.cmbResolutionList.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbResolutionList.FormattingEnabled = True
        Me.cmbResolutionList.FoucusColor = System.Drawing.Color.LightGreen
        Me.cmbResolutionList.Location = New System.Drawing.Point(8, 101)
        Me.cmbResolutionList.Name = "cmbResolutionList"
        Me.cmbResolutionList.Size = New System.Drawing.Size(200, 24)
        Me.cmbResolutionList.TabIndex = 39
        '
        'gpbSnapShot
        '
        Me.gpbSnapShot.Controls.Add(Me.btnSnapShot)
        Me.gpbSnapShot.Controls.Add(Me.btnRestart)
        Me.gpbSnapShot.Enabled = False
        Me.gpbSnapShot.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.gpbSnapShot.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.gpbSnapShot.Location = New System.Drawing.Point(4, 266)
        Me.gpbSnapShot.Name = "gpbSnapShot"
        Me.gpbSnapShot.Size = New System.Drawing.Size(218, 116)
        Me.gpbSnapShot.TabIndex = 43
        Me.gpbSnapShot.TabStop = False
        Me.gpbSnapShot.Text = "撮影"
        '
        'btnSnapShot
        '
        Me.btnSnapShot.FunctionKey = ""
        Me.btnSnapShot.Location = New System.Drawing.Point(3, 22)
        Me.btnSnapShot.Name = "btnSnapShot"
        Me.btnSnapShot.ShiftEnterNext = True
        Me.btnSnapShot.Size = New System.Drawing.Size(105, 74)
        Me.btnSnapShot.TabIndex = 35
        Me.btnSnapShot.TabStop = False
        Me.btnSnapShot.Text = "スナップショット" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "[ENTER]"
        Me.btnSnapShot.UseVisualStyleBackColor = True
        '
        'btnRestart
        '
        Me.btnRestart.Enabled = False
        Me.btnRestart.FunctionKey = ""
        Me.btnRestart.Location = New System.Drawing.Point(108, 22)
        Me.btnRestart.Name = "btnRestart"
        Me.btnRestart.ShiftEnterNext = True
        Me.btnRestart.Size = New System.Drawing.Size(105, 74)
        Me.btnRestart.TabIndex = 41
        Me.btnRestart.TabStop = False
        Me.btnRestart.Text = "やり直し" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "[スペース]"
        Me.btnRestart.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 419)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(784, 22)
        Me.StatusStrip1.TabIndex = 44
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Yu Gothic UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'ScanForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 441)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.gpbSnapShot)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.picOriginImage)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "ScanForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ScanForm"
        CType(Me.picOriginImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gpbSnapShot.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picOriginImage As System.Windows.Forms.PictureBox
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnSnapShot As UnFocusButton
    Friend WithEvents cmbCameraList As FocusComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbResolutionList As FocusComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnRestart As UnFocusButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents gpbSnapShot As GroupBox
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
End Class
