Namespace ObneBex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegist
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRegist))
        Me.btnContinue = New System.Windows.Forms.Button()
        Me.btnBuy = New System.Windows.Forms.Button()
        Me.btnRegist = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tryremain = New System.Windows.Forms.Label()
        Me.flg_data1 = New System.Windows.Forms.TextBox()
        Me.flg_data2 = New System.Windows.Forms.TextBox()
        Me.flg_strInitCode2 = New System.Windows.Forms.TextBox()
        Me.msg1_1 = New System.Windows.Forms.TextBox()
        Me.msg2_1 = New System.Windows.Forms.TextBox()
        Me.msg2_2 = New System.Windows.Forms.TextBox()
        Me.msg1_2 = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.liky1 = New System.Windows.Forms.TextBox()
        Me.liky2 = New System.Windows.Forms.TextBox()
        Me.liky3 = New System.Windows.Forms.TextBox()
        Me.liky4 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_liky = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnContinue
        '
        Me.btnContinue.Location = New System.Drawing.Point(31, 124)
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.Size = New System.Drawing.Size(94, 23)
        Me.btnContinue.TabIndex = 0
        Me.btnContinue.Text = "試用を続ける"
        Me.btnContinue.UseVisualStyleBackColor = True
        '
        'btnBuy
        '
        Me.btnBuy.Location = New System.Drawing.Point(143, 124)
        Me.btnBuy.Name = "btnBuy"
        Me.btnBuy.Size = New System.Drawing.Size(94, 23)
        Me.btnBuy.TabIndex = 1
        Me.btnBuy.Text = "ライセンス購入"
        Me.btnBuy.UseVisualStyleBackColor = True
        '
        'btnRegist
        '
        Me.btnRegist.Location = New System.Drawing.Point(243, 124)
        Me.btnRegist.Name = "btnRegist"
        Me.btnRegist.Size = New System.Drawing.Size(94, 23)
        Me.btnRegist.TabIndex = 2
        Me.btnRegist.Text = "ライセンス登録"
        Me.btnRegist.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tryremain)
        Me.GroupBox1.Location = New System.Drawing.Point(45, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(268, 35)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        '
        'tryremain
        '
        Me.tryremain.Location = New System.Drawing.Point(6, 15)
        Me.tryremain.Name = "tryremain"
        Me.tryremain.Size = New System.Drawing.Size(256, 12)
        Me.tryremain.TabIndex = 7
        Me.tryremain.Text = "試用期間　　残り 30日"
        Me.tryremain.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flg_data1
        '
        Me.flg_data1.Location = New System.Drawing.Point(294, 15)
        Me.flg_data1.Name = "flg_data1"
        Me.flg_data1.Size = New System.Drawing.Size(10, 19)
        Me.flg_data1.TabIndex = 15
        Me.flg_data1.Visible = False
        '
        'flg_data2
        '
        Me.flg_data2.Location = New System.Drawing.Point(310, 15)
        Me.flg_data2.Name = "flg_data2"
        Me.flg_data2.Size = New System.Drawing.Size(10, 19)
        Me.flg_data2.TabIndex = 16
        Me.flg_data2.Visible = False
        '
        'flg_strInitCode2
        '
        Me.flg_strInitCode2.Location = New System.Drawing.Point(278, 15)
        Me.flg_strInitCode2.Name = "flg_strInitCode2"
        Me.flg_strInitCode2.Size = New System.Drawing.Size(10, 19)
        Me.flg_strInitCode2.TabIndex = 14
        Me.flg_strInitCode2.Visible = False
        '
        'msg1_1
        '
        Me.msg1_1.Location = New System.Drawing.Point(319, 86)
        Me.msg1_1.Name = "msg1_1"
        Me.msg1_1.Size = New System.Drawing.Size(10, 19)
        Me.msg1_1.TabIndex = 17
        Me.msg1_1.Visible = False
        '
        'msg2_1
        '
        Me.msg2_1.Location = New System.Drawing.Point(335, 86)
        Me.msg2_1.Name = "msg2_1"
        Me.msg2_1.Size = New System.Drawing.Size(10, 19)
        Me.msg2_1.TabIndex = 18
        Me.msg2_1.Visible = False
        '
        'msg2_2
        '
        Me.msg2_2.Location = New System.Drawing.Point(335, 111)
        Me.msg2_2.Name = "msg2_2"
        Me.msg2_2.Size = New System.Drawing.Size(10, 19)
        Me.msg2_2.TabIndex = 20
        Me.msg2_2.Visible = False
        '
        'msg1_2
        '
        Me.msg1_2.Location = New System.Drawing.Point(319, 111)
        Me.msg1_2.Name = "msg1_2"
        Me.msg1_2.Size = New System.Drawing.Size(10, 19)
        Me.msg1_2.TabIndex = 19
        Me.msg1_2.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.liky1)
        Me.Panel1.Controls.Add(Me.liky2)
        Me.Panel1.Controls.Add(Me.liky3)
        Me.Panel1.Controls.Add(Me.liky4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.lbl_liky)
        Me.Panel1.Location = New System.Drawing.Point(44, 81)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(283, 34)
        Me.Panel1.TabIndex = 22
        '
        'liky1
        '
        Me.liky1.Location = New System.Drawing.Point(78, 5)
        Me.liky1.Name = "liky1"
        Me.liky1.Size = New System.Drawing.Size(36, 19)
        Me.liky1.TabIndex = 22
        '
        'liky2
        '
        Me.liky2.Location = New System.Drawing.Point(130, 5)
        Me.liky2.Name = "liky2"
        Me.liky2.Size = New System.Drawing.Size(35, 19)
        Me.liky2.TabIndex = 25
        '
        'liky3
        '
        Me.liky3.Location = New System.Drawing.Point(182, 5)
        Me.liky3.Name = "liky3"
        Me.liky3.Size = New System.Drawing.Size(35, 19)
        Me.liky3.TabIndex = 26
        '
        'liky4
        '
        Me.liky4.Location = New System.Drawing.Point(234, 5)
        Me.liky4.Name = "liky4"
        Me.liky4.Size = New System.Drawing.Size(35, 19)
        Me.liky4.TabIndex = 27
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(160, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 18)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "-"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(108, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 18)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "-"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(212, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 18)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "-"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_liky
        '
        Me.lbl_liky.AutoSize = True
        Me.lbl_liky.Location = New System.Drawing.Point(2, 8)
        Me.lbl_liky.Name = "lbl_liky"
        Me.lbl_liky.Size = New System.Drawing.Size(70, 12)
        Me.lbl_liky.TabIndex = 23
        Me.lbl_liky.Text = "ライセンスキー"
        '
        'frmRegist
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(366, 170)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.msg2_2)
        Me.Controls.Add(Me.msg1_2)
        Me.Controls.Add(Me.msg2_1)
        Me.Controls.Add(Me.msg1_1)
        Me.Controls.Add(Me.flg_data2)
        Me.Controls.Add(Me.flg_data1)
        Me.Controls.Add(Me.flg_strInitCode2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnRegist)
        Me.Controls.Add(Me.btnBuy)
        Me.Controls.Add(Me.btnContinue)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRegist"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ライセンス入力"
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnContinue As System.Windows.Forms.Button
    Friend WithEvents btnBuy As System.Windows.Forms.Button
    Friend WithEvents btnRegist As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tryremain As System.Windows.Forms.Label
    Friend WithEvents flg_data1 As System.Windows.Forms.TextBox
    Friend WithEvents flg_data2 As System.Windows.Forms.TextBox
    Friend WithEvents flg_strInitCode2 As System.Windows.Forms.TextBox
    Friend WithEvents msg1_1 As System.Windows.Forms.TextBox
    Friend WithEvents msg2_1 As System.Windows.Forms.TextBox
    Friend WithEvents msg2_2 As System.Windows.Forms.TextBox
    Friend WithEvents msg1_2 As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents liky1 As System.Windows.Forms.TextBox
    Friend WithEvents liky2 As System.Windows.Forms.TextBox
    Friend WithEvents liky3 As System.Windows.Forms.TextBox
    Friend WithEvents liky4 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl_liky As System.Windows.Forms.Label
End Class
End Namespace
