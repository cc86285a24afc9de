<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDssSignatureSelect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDssSignatureSelect))
        Me.gpbSignature = New System.Windows.Forms.GroupBox
        Me.optZeirishi = New System.Windows.Forms.RadioButton
        Me.optNozeisha = New System.Windows.Forms.RadioButton
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.gpbSignature.SuspendLayout()
        Me.SuspendLayout()
        '
        'gpbSignature
        '
        Me.gpbSignature.Controls.Add(Me.optZeirishi)
        Me.gpbSignature.Controls.Add(Me.optNozeisha)
        Me.gpbSignature.Location = New System.Drawing.Point(17, 12)
        Me.gpbSignature.Name = "gpbSignature"
        Me.gpbSignature.Size = New System.Drawing.Size(245, 43)
        Me.gpbSignature.TabIndex = 0
        Me.gpbSignature.TabStop = False
        Me.gpbSignature.Text = "署名する利用者の選択"
        '
        'optZeirishi
        '
        Me.optZeirishi.AutoSize = True
        Me.optZeirishi.Checked = True
        Me.optZeirishi.Location = New System.Drawing.Point(140, 18)
        Me.optZeirishi.Name = "optZeirishi"
        Me.optZeirishi.Size = New System.Drawing.Size(59, 16)
        Me.optZeirishi.TabIndex = 1
        Me.optZeirishi.TabStop = True
        Me.optZeirishi.Text = "税理士"
        Me.optZeirishi.UseVisualStyleBackColor = True
        '
        'optNozeisha
        '
        Me.optNozeisha.AutoSize = True
        Me.optNozeisha.Location = New System.Drawing.Point(17, 18)
        Me.optNozeisha.Name = "optNozeisha"
        Me.optNozeisha.Size = New System.Drawing.Size(59, 16)
        Me.optNozeisha.TabIndex = 0
        Me.optNozeisha.Text = "納税者"
        Me.optNozeisha.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(98, 69)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(76, 24)
        Me.btnNext.TabIndex = 1
        Me.btnNext.Text = "次へ"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(180, 69)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmDssSignatureSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(279, 105)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.gpbSignature)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmDssSignatureSelect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "署名利用者選択"
        Me.gpbSignature.ResumeLayout(False)
        Me.gpbSignature.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gpbSignature As System.Windows.Forms.GroupBox
    Friend WithEvents optZeirishi As System.Windows.Forms.RadioButton
    Friend WithEvents optNozeisha As System.Windows.Forms.RadioButton
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
