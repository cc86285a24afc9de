<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDssEtaxCertShitei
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDssEtaxCertShitei))
        Me.btnOK = New System.Windows.Forms.Button
        Me.gpbDenshiCertificate = New System.Windows.Forms.GroupBox
        Me.optFileReference = New System.Windows.Forms.RadioButton
        Me.optICCard = New System.Windows.Forms.RadioButton
        Me.btnReference = New System.Windows.Forms.Button
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.lblFileName = New System.Windows.Forms.Label
        Me.cboNinshoServiceName = New System.Windows.Forms.ComboBox
        Me.lblNinshoServiceName = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.gpbDenshiCertificate.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(435, 236)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(97, 32)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'gpbDenshiCertificate
        '
        Me.gpbDenshiCertificate.Controls.Add(Me.optFileReference)
        Me.gpbDenshiCertificate.Controls.Add(Me.optICCard)
        Me.gpbDenshiCertificate.Controls.Add(Me.btnReference)
        Me.gpbDenshiCertificate.Controls.Add(Me.txtPassword)
        Me.gpbDenshiCertificate.Controls.Add(Me.txtFileName)
        Me.gpbDenshiCertificate.Controls.Add(Me.lblPassword)
        Me.gpbDenshiCertificate.Controls.Add(Me.lblFileName)
        Me.gpbDenshiCertificate.Controls.Add(Me.cboNinshoServiceName)
        Me.gpbDenshiCertificate.Controls.Add(Me.lblNinshoServiceName)
        Me.gpbDenshiCertificate.Location = New System.Drawing.Point(16, 15)
        Me.gpbDenshiCertificate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gpbDenshiCertificate.Name = "gpbDenshiCertificate"
        Me.gpbDenshiCertificate.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.gpbDenshiCertificate.Size = New System.Drawing.Size(643, 214)
        Me.gpbDenshiCertificate.TabIndex = 0
        Me.gpbDenshiCertificate.TabStop = False
        Me.gpbDenshiCertificate.Text = "電子証明書の指定"
        '
        'optFileReference
        '
        Me.optFileReference.AutoSize = True
        Me.optFileReference.Location = New System.Drawing.Point(11, 100)
        Me.optFileReference.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.optFileReference.Name = "optFileReference"
        Me.optFileReference.Size = New System.Drawing.Size(100, 19)
        Me.optFileReference.TabIndex = 2
        Me.optFileReference.TabStop = True
        Me.optFileReference.Text = "ファイル参照"
        Me.optFileReference.UseVisualStyleBackColor = True
        '
        'optICCard
        '
        Me.optICCard.AutoSize = True
        Me.optICCard.Checked = True
        Me.optICCard.Location = New System.Drawing.Point(11, 34)
        Me.optICCard.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.optICCard.Name = "optICCard"
        Me.optICCard.Size = New System.Drawing.Size(76, 19)
        Me.optICCard.TabIndex = 1
        Me.optICCard.TabStop = True
        Me.optICCard.Text = "ICカード"
        Me.optICCard.UseVisualStyleBackColor = True
        '
        'btnReference
        '
        Me.btnReference.Location = New System.Drawing.Point(547, 119)
        Me.btnReference.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnReference.Name = "btnReference"
        Me.btnReference.Size = New System.Drawing.Size(75, 30)
        Me.btnReference.TabIndex = 4
        Me.btnReference.Text = "参照"
        Me.btnReference.UseVisualStyleBackColor = True
        '
        'txtPassword
        '
        Me.txtPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPassword.Location = New System.Drawing.Point(159, 156)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(365, 22)
        Me.txtPassword.TabIndex = 5
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(159, 122)
        Me.txtFileName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Size = New System.Drawing.Size(365, 22)
        Me.txtFileName.TabIndex = 0
        Me.txtFileName.TabStop = False
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(73, 160)
        Me.lblPassword.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(72, 15)
        Me.lblPassword.TabIndex = 0
        Me.lblPassword.Text = "パスワード："
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(75, 126)
        Me.lblFileName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(72, 15)
        Me.lblFileName.TabIndex = 0
        Me.lblFileName.Text = "ファイル名："
        '
        'cboNinshoServiceName
        '
        Me.cboNinshoServiceName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNinshoServiceName.FormattingEnabled = True
        Me.cboNinshoServiceName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cboNinshoServiceName.Items.AddRange(New Object() {"日本税理士会連合会電子認証局", "公的個人認証サービス", "TDB電子認証局TypeA", "ビジネス認証サービスタイプ１", "TOiNX電子入札対応認証サービス", "CTI電子入札・申請届出対応電子認証サービス", "NDN法人認証カードサービス", "NTTアプリエe-Probatio PSサービス", "セコムパスポートforG-ID", "よんでん電子入札対応認証サービス", "NTTアプリエe-Probatio PS2サービス", "MJS電子証明書サービス", "ジャパンネット　コアシステム認証局"})
        Me.cboNinshoServiceName.Location = New System.Drawing.Point(159, 56)
        Me.cboNinshoServiceName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboNinshoServiceName.MaxDropDownItems = 15
        Me.cboNinshoServiceName.Name = "cboNinshoServiceName"
        Me.cboNinshoServiceName.Size = New System.Drawing.Size(463, 23)
        Me.cboNinshoServiceName.TabIndex = 3
        '
        'lblNinshoServiceName
        '
        Me.lblNinshoServiceName.AutoSize = True
        Me.lblNinshoServiceName.Location = New System.Drawing.Point(23, 60)
        Me.lblNinshoServiceName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNinshoServiceName.Name = "lblNinshoServiceName"
        Me.lblNinshoServiceName.Size = New System.Drawing.Size(121, 15)
        Me.lblNinshoServiceName.TabIndex = 0
        Me.lblNinshoServiceName.Text = "認証局サービス名："
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(540, 236)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(97, 32)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmDssEtaxCertShitei
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(680, 284)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.gpbDenshiCertificate)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.Name = "frmDssEtaxCertShitei"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "電子証明書指定"
        Me.gpbDenshiCertificate.ResumeLayout(False)
        Me.gpbDenshiCertificate.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents gpbDenshiCertificate As System.Windows.Forms.GroupBox
    Friend WithEvents cboNinshoServiceName As System.Windows.Forms.ComboBox
    Friend WithEvents lblNinshoServiceName As System.Windows.Forms.Label
    Friend WithEvents btnReference As System.Windows.Forms.Button
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents optFileReference As System.Windows.Forms.RadioButton
    Friend WithEvents optICCard As System.Windows.Forms.RadioButton
End Class
