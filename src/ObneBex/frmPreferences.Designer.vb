Namespace ObneBex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPreferences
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Masters_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Notes_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Slides_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Pages_CheckBox = New System.Windows.Forms.CheckBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lng_ComboBox = New System.Windows.Forms.ComboBox()
        Me.lblLng = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Masters_CheckBox)
        Me.GroupBox1.Controls.Add(Me.Notes_CheckBox)
        Me.GroupBox1.Controls.Add(Me.Slides_CheckBox)
        Me.GroupBox1.Controls.Add(Me.Pages_CheckBox)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(134, 121)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "検索条件"
        '
        'Masters_CheckBox
        '
        Me.Masters_CheckBox.AutoSize = True
        Me.Masters_CheckBox.Location = New System.Drawing.Point(27, 88)
        Me.Masters_CheckBox.Name = "Masters_CheckBox"
        Me.Masters_CheckBox.Size = New System.Drawing.Size(50, 16)
        Me.Masters_CheckBox.TabIndex = 4
        Me.Masters_CheckBox.Text = "マスタ"
        Me.Masters_CheckBox.UseVisualStyleBackColor = True
        '
        'Notes_CheckBox
        '
        Me.Notes_CheckBox.AutoSize = True
        Me.Notes_CheckBox.Location = New System.Drawing.Point(27, 66)
        Me.Notes_CheckBox.Name = "Notes_CheckBox"
        Me.Notes_CheckBox.Size = New System.Drawing.Size(50, 16)
        Me.Notes_CheckBox.TabIndex = 3
        Me.Notes_CheckBox.Text = "ノート"
        Me.Notes_CheckBox.UseVisualStyleBackColor = True
        '
        'Slides_CheckBox
        '
        Me.Slides_CheckBox.AutoSize = True
        Me.Slides_CheckBox.Checked = True
        Me.Slides_CheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Slides_CheckBox.Location = New System.Drawing.Point(27, 44)
        Me.Slides_CheckBox.Name = "Slides_CheckBox"
        Me.Slides_CheckBox.Size = New System.Drawing.Size(59, 16)
        Me.Slides_CheckBox.TabIndex = 2
        Me.Slides_CheckBox.Text = "スライド"
        Me.Slides_CheckBox.UseVisualStyleBackColor = True
        '
        'Pages_CheckBox
        '
        Me.Pages_CheckBox.AutoSize = True
        Me.Pages_CheckBox.Checked = True
        Me.Pages_CheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Pages_CheckBox.Location = New System.Drawing.Point(27, 22)
        Me.Pages_CheckBox.Name = "Pages_CheckBox"
        Me.Pages_CheckBox.Size = New System.Drawing.Size(54, 16)
        Me.Pages_CheckBox.TabIndex = 1
        Me.Pages_CheckBox.Text = "ページ"
        Me.Pages_CheckBox.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(159, 12)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(76, 20)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(159, 38)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(76, 20)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "保存"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(159, 64)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(76, 20)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lng_ComboBox
        '
        Me.lng_ComboBox.FormattingEnabled = True
        Me.lng_ComboBox.Items.AddRange(New Object() {"日本語(Japanese)", "英語(English)"})
        Me.lng_ComboBox.Location = New System.Drawing.Point(15, 164)
        Me.lng_ComboBox.Name = "lng_ComboBox"
        Me.lng_ComboBox.Size = New System.Drawing.Size(131, 20)
        Me.lng_ComboBox.TabIndex = 5
        '
        'lblLng
        '
        Me.lblLng.AutoSize = True
        Me.lblLng.Location = New System.Drawing.Point(13, 149)
        Me.lblLng.Name = "lblLng"
        Me.lblLng.Size = New System.Drawing.Size(85, 12)
        Me.lblLng.TabIndex = 9
        Me.lblLng.Text = "言語(Language)"
        '
        'frmPreferences
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(247, 199)
        Me.Controls.Add(Me.lblLng)
        Me.Controls.Add(Me.lng_ComboBox)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPreferences"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "環境設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Masters_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Notes_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Slides_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Pages_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lng_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents lblLng As System.Windows.Forms.Label
End Class
End Namespace
