<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateInputControl
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.txtDay = New FocusTextBox()
        Me.txtMonth = New FocusTextBox()
        Me.txtYear = New FocusTextBox()
        Me.Panel2.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.txtDay)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.txtMonth)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.txtYear)
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(174, 25)
        Me.Panel2.TabIndex = 78
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(143, 4)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(24, 16)
        Me.Label10.TabIndex = 81
        Me.Label10.Text = "日"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(91, 4)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(24, 16)
        Me.Label8.TabIndex = 79
        Me.Label8.Text = "月"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(40, 4)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(24, 16)
        Me.Label7.TabIndex = 77
        Me.Label7.Text = "年"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'txtDay
        '
        Me.txtDay.CommaFormat = False
        Me.txtDay.DecimalDigit = 0
        Me.txtDay.EnterNext = True
        Me.txtDay.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDay.FoucusColor = System.Drawing.Color.LightGreen
        Me.txtDay.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtDay.IntegerDigit = 2
        Me.txtDay.Location = New System.Drawing.Point(116, 0)
        Me.txtDay.MaxLength = 3
        Me.txtDay.MinusFormat = False
        Me.txtDay.Name = "txtDay"
        Me.txtDay.Numeric = True
        Me.txtDay.PresentValue = "12"
        Me.txtDay.Size = New System.Drawing.Size(25, 23)
        Me.txtDay.TabIndex = 80
        Me.txtDay.Text = "12"
        Me.txtDay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtDay.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'txtMonth
        '
        Me.txtMonth.CommaFormat = False
        Me.txtMonth.DecimalDigit = 0
        Me.txtMonth.EnterNext = True
        Me.txtMonth.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMonth.FoucusColor = System.Drawing.Color.LightGreen
        Me.txtMonth.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtMonth.IntegerDigit = 2
        Me.txtMonth.Location = New System.Drawing.Point(64, 0)
        Me.txtMonth.MaxLength = 3
        Me.txtMonth.MinusFormat = False
        Me.txtMonth.Name = "txtMonth"
        Me.txtMonth.Numeric = True
        Me.txtMonth.PresentValue = "12"
        Me.txtMonth.Size = New System.Drawing.Size(25, 23)
        Me.txtMonth.TabIndex = 78
        Me.txtMonth.Text = "12"
        Me.txtMonth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtMonth.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'txtYear
        '
        Me.txtYear.CommaFormat = False
        Me.txtYear.DecimalDigit = 0
        Me.txtYear.EnterNext = True
        Me.txtYear.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtYear.FoucusColor = System.Drawing.Color.LightGreen
        Me.txtYear.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtYear.IntegerDigit = 4
        Me.txtYear.Location = New System.Drawing.Point(0, 0)
        Me.txtYear.MaxLength = 5
        Me.txtYear.MinusFormat = False
        Me.txtYear.Name = "txtYear"
        Me.txtYear.Numeric = True
        Me.txtYear.PresentValue = "2020"
        Me.txtYear.Size = New System.Drawing.Size(38, 23)
        Me.txtYear.TabIndex = 76
        Me.txtYear.Text = "2020"
        Me.txtYear.Value = New Decimal(New Integer() {2020, 0, 0, 0})
        '
        'DateInputControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel2)
        Me.Name = "DateInputControl"
        Me.Size = New System.Drawing.Size(175, 26)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel2 As Panel
    Friend WithEvents Label10 As Label
    Friend WithEvents txtDay As FocusTextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents txtMonth As FocusTextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtYear As FocusTextBox
    Friend WithEvents ErrorProvider1 As ErrorProvider
End Class
