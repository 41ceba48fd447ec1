<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MenuForm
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MenuForm))
        Me.btnEmviroment = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnLicense = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.btnImageCut = New System.Windows.Forms.Button()
        Me.btnCamCut = New System.Windows.Forms.Button()
        Me.btnHelper = New System.Windows.Forms.Button()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnEmviroment
        '
        Me.btnEmviroment.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnEmviroment.Location = New System.Drawing.Point(24, 224)
        Me.btnEmviroment.Name = "btnEmviroment"
        Me.btnEmviroment.Size = New System.Drawing.Size(299, 47)
        Me.btnEmviroment.TabIndex = 3
        Me.btnEmviroment.Text = "環境設定(&E)"
        Me.btnEmviroment.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.Location = New System.Drawing.Point(24, 329)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(299, 47)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "終了(&X)"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnLicense
        '
        Me.btnLicense.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnLicense.Location = New System.Drawing.Point(24, 271)
        Me.btnLicense.Name = "btnLicense"
        Me.btnLicense.Size = New System.Drawing.Size(299, 47)
        Me.btnLicense.TabIndex = 4
        Me.btnLicense.Text = "バージョン情報＆ライセンス登録(&L)"
        Me.btnLicense.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'btnImageCut
        '
        Me.btnImageCut.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnImageCut.Location = New System.Drawing.Point(24, 82)
        Me.btnImageCut.Name = "btnImageCut"
        Me.btnImageCut.Size = New System.Drawing.Size(301, 47)
        Me.btnImageCut.TabIndex = 2
        Me.btnImageCut.Text = "画像から切り出し(&C)"
        Me.btnImageCut.UseVisualStyleBackColor = True
        Me.btnImageCut.Visible = False
        '
        'btnCamCut
        '
        Me.btnCamCut.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCamCut.Image = CType(resources.GetObject("btnCamCut.Image"), System.Drawing.Image)
        Me.btnCamCut.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCamCut.Location = New System.Drawing.Point(24, 29)
        Me.btnCamCut.Name = "btnCamCut"
        Me.btnCamCut.Size = New System.Drawing.Size(301, 58)
        Me.btnCamCut.TabIndex = 1
        Me.btnCamCut.Text = "証憑をWebカメラでスキャン(&S)"
        Me.btnCamCut.UseVisualStyleBackColor = True
        '
        'btnHelper
        '
        Me.btnHelper.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHelper.Image = CType(resources.GetObject("btnHelper.Image"), System.Drawing.Image)
        Me.btnHelper.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelper.Location = New System.Drawing.Point(24, 127)
        Me.btnHelper.Name = "btnHelper"
        Me.btnHelper.Size = New System.Drawing.Size(301, 58)
        Me.btnHelper.TabIndex = 0
        Me.btnHelper.Text = "検索条件付ファイル名" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "設定・保存(&R)"
        Me.btnHelper.UseVisualStyleBackColor = True
        '
        'MenuForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(340, 385)
        Me.Controls.Add(Me.btnHelper)
        Me.Controls.Add(Me.btnLicense)
        Me.Controls.Add(Me.btnCamCut)
        Me.Controls.Add(Me.btnImageCut)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnEmviroment)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MenuForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "スキャナ保存ヘルパー"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnEmviroment As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnLicense As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents btnHelper As Button
    Friend WithEvents btnCamCut As Button
    Friend WithEvents btnImageCut As Button
End Class
