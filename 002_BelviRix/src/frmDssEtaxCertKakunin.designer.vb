<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDssEtaxCertKakunin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDssEtaxCertKakunin))
        Me.gpbDenshiCertificate = New System.Windows.Forms.GroupBox
        Me.lblYukoKigen2 = New System.Windows.Forms.Label
        Me.lblHakkoMoto2 = New System.Windows.Forms.Label
        Me.lblHakkoSaki2 = New System.Windows.Forms.Label
        Me.lblYukoKigen1 = New System.Windows.Forms.Label
        Me.lblHakkoMoto1 = New System.Windows.Forms.Label
        Me.lblHakkoSaki1 = New System.Windows.Forms.Label
        Me.btnReturn = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.gpbDenshiCertificate.SuspendLayout()
        Me.SuspendLayout()
        '
        'gpbDenshiCertificate
        '
        Me.gpbDenshiCertificate.Controls.Add(Me.lblYukoKigen2)
        Me.gpbDenshiCertificate.Controls.Add(Me.lblHakkoMoto2)
        Me.gpbDenshiCertificate.Controls.Add(Me.lblHakkoSaki2)
        Me.gpbDenshiCertificate.Controls.Add(Me.lblYukoKigen1)
        Me.gpbDenshiCertificate.Controls.Add(Me.lblHakkoMoto1)
        Me.gpbDenshiCertificate.Controls.Add(Me.lblHakkoSaki1)
        Me.gpbDenshiCertificate.Location = New System.Drawing.Point(22, 12)
        Me.gpbDenshiCertificate.Name = "gpbDenshiCertificate"
        Me.gpbDenshiCertificate.Size = New System.Drawing.Size(448, 128)
        Me.gpbDenshiCertificate.TabIndex = 0
        Me.gpbDenshiCertificate.TabStop = False
        Me.gpbDenshiCertificate.Text = "電子証明書の内容"
        '
        'lblYukoKigen2
        '
        Me.lblYukoKigen2.AutoEllipsis = True
        Me.lblYukoKigen2.Location = New System.Drawing.Point(127, 87)
        Me.lblYukoKigen2.Name = "lblYukoKigen2"
        Me.lblYukoKigen2.Size = New System.Drawing.Size(310, 12)
        Me.lblYukoKigen2.TabIndex = 5
        Me.lblYukoKigen2.Text = "2008/11/06 ～ 2009/11/07"
        '
        'lblHakkoMoto2
        '
        Me.lblHakkoMoto2.AutoEllipsis = True
        Me.lblHakkoMoto2.Location = New System.Drawing.Point(127, 58)
        Me.lblHakkoMoto2.Name = "lblHakkoMoto2"
        Me.lblHakkoMoto2.Size = New System.Drawing.Size(310, 12)
        Me.lblHakkoMoto2.TabIndex = 4
        Me.lblHakkoMoto2.Text = "VerSign Class 3 Code Signing 2004 CA"
        '
        'lblHakkoSaki2
        '
        Me.lblHakkoSaki2.AutoEllipsis = True
        Me.lblHakkoSaki2.Location = New System.Drawing.Point(127, 29)
        Me.lblHakkoSaki2.Name = "lblHakkoSaki2"
        Me.lblHakkoSaki2.Size = New System.Drawing.Size(310, 12)
        Me.lblHakkoSaki2.TabIndex = 3
        Me.lblHakkoSaki2.Text = "Example Software Inc."
        '
        'lblYukoKigen1
        '
        Me.lblYukoKigen1.AutoSize = True
        Me.lblYukoKigen1.Location = New System.Drawing.Point(37, 87)
        Me.lblYukoKigen1.Name = "lblYukoKigen1"
        Me.lblYukoKigen1.Size = New System.Drawing.Size(59, 12)
        Me.lblYukoKigen1.TabIndex = 2
        Me.lblYukoKigen1.Text = "有効期間："
        '
        'lblHakkoMoto1
        '
        Me.lblHakkoMoto1.AutoSize = True
        Me.lblHakkoMoto1.Location = New System.Drawing.Point(49, 58)
        Me.lblHakkoMoto1.Name = "lblHakkoMoto1"
        Me.lblHakkoMoto1.Size = New System.Drawing.Size(47, 12)
        Me.lblHakkoMoto1.TabIndex = 1
        Me.lblHakkoMoto1.Text = "発行元："
        '
        'lblHakkoSaki1
        '
        Me.lblHakkoSaki1.AutoSize = True
        Me.lblHakkoSaki1.Location = New System.Drawing.Point(49, 29)
        Me.lblHakkoSaki1.Name = "lblHakkoSaki1"
        Me.lblHakkoSaki1.Size = New System.Drawing.Size(47, 12)
        Me.lblHakkoSaki1.TabIndex = 0
        Me.lblHakkoSaki1.Text = "発行先："
        '
        'btnReturn
        '
        Me.btnReturn.Location = New System.Drawing.Point(233, 151)
        Me.btnReturn.Name = "btnReturn"
        Me.btnReturn.Size = New System.Drawing.Size(70, 24)
        Me.btnReturn.TabIndex = 1
        Me.btnReturn.Text = "戻る"
        Me.btnReturn.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(311, 151)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(70, 24)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(388, 151)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(70, 24)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmDssEtaxCertKakunin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(488, 193)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnReturn)
        Me.Controls.Add(Me.gpbDenshiCertificate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmDssEtaxCertKakunin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "電子証明書確認"
        Me.gpbDenshiCertificate.ResumeLayout(False)
        Me.gpbDenshiCertificate.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gpbDenshiCertificate As System.Windows.Forms.GroupBox
    Friend WithEvents lblYukoKigen2 As System.Windows.Forms.Label
    Friend WithEvents lblHakkoMoto2 As System.Windows.Forms.Label
    Friend WithEvents lblHakkoSaki2 As System.Windows.Forms.Label
    Friend WithEvents lblYukoKigen1 As System.Windows.Forms.Label
    Friend WithEvents lblHakkoMoto1 As System.Windows.Forms.Label
    Friend WithEvents lblHakkoSaki1 As System.Windows.Forms.Label
    Friend WithEvents btnReturn As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
