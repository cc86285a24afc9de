<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDssMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDssMain))
        Me.lblDataFile = New System.Windows.Forms.Label
        Me.txtDataFile = New System.Windows.Forms.TextBox
        Me.btnReference = New System.Windows.Forms.Button
        Me.btnSend = New System.Windows.Forms.Button
        Me.btnEnd = New System.Windows.Forms.Button
        Me.lblUserIDNumber = New System.Windows.Forms.Label
        Me.txtUserIDNumber = New System.Windows.Forms.TextBox
        Me.btnSignature = New System.Windows.Forms.Button
        Me.btnMessage = New System.Windows.Forms.Button
        Me.lblNotice1 = New System.Windows.Forms.Label
        Me.stbLoginInfo = New System.Windows.Forms.StatusStrip
        Me.tslLoginInfo = New System.Windows.Forms.ToolStripStatusLabel
        Me.gpbDataInfo = New System.Windows.Forms.GroupBox
        Me.lblSignature2 = New System.Windows.Forms.Label
        Me.lblSignature1 = New System.Windows.Forms.Label
        Me.lblTetsuzuki2 = New System.Windows.Forms.Label
        Me.lblNozeisha2 = New System.Windows.Forms.Label
        Me.lblTetsuzuki1 = New System.Windows.Forms.Label
        Me.lblNozeisha1 = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Button
        Me.stbLoginInfo.SuspendLayout()
        Me.gpbDataInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblDataFile
        '
        Me.lblDataFile.AutoSize = True
        Me.lblDataFile.Location = New System.Drawing.Point(15, 60)
        Me.lblDataFile.Name = "lblDataFile"
        Me.lblDataFile.Size = New System.Drawing.Size(97, 12)
        Me.lblDataFile.TabIndex = 0
        Me.lblDataFile.Text = "申請データファイル："
        '
        'txtDataFile
        '
        Me.txtDataFile.Location = New System.Drawing.Point(118, 57)
        Me.txtDataFile.Name = "txtDataFile"
        Me.txtDataFile.ReadOnly = True
        Me.txtDataFile.Size = New System.Drawing.Size(181, 19)
        Me.txtDataFile.TabIndex = 1
        Me.txtDataFile.TabStop = False
        '
        'btnReference
        '
        Me.btnReference.Location = New System.Drawing.Point(305, 54)
        Me.btnReference.Name = "btnReference"
        Me.btnReference.Size = New System.Drawing.Size(50, 24)
        Me.btnReference.TabIndex = 2
        Me.btnReference.Text = "参照"
        Me.btnReference.UseVisualStyleBackColor = True
        '
        'btnSend
        '
        Me.btnSend.Enabled = False
        Me.btnSend.Location = New System.Drawing.Point(268, 204)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(100, 23)
        Me.btnSend.TabIndex = 6
        Me.btnSend.Text = "送信"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(372, 204)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(100, 23)
        Me.btnEnd.TabIndex = 7
        Me.btnEnd.Text = "終了"
        Me.btnEnd.UseVisualStyleBackColor = True
        '
        'lblUserIDNumber
        '
        Me.lblUserIDNumber.AutoSize = True
        Me.lblUserIDNumber.Location = New System.Drawing.Point(17, 85)
        Me.lblUserIDNumber.Name = "lblUserIDNumber"
        Me.lblUserIDNumber.Size = New System.Drawing.Size(95, 12)
        Me.lblUserIDNumber.TabIndex = 0
        Me.lblUserIDNumber.Text = "利用者識別番号："
        '
        'txtUserIDNumber
        '
        Me.txtUserIDNumber.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.txtUserIDNumber.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.txtUserIDNumber.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtUserIDNumber.Location = New System.Drawing.Point(118, 82)
        Me.txtUserIDNumber.MaxLength = 16
        Me.txtUserIDNumber.Name = "txtUserIDNumber"
        Me.txtUserIDNumber.Size = New System.Drawing.Size(237, 19)
        Me.txtUserIDNumber.TabIndex = 3
        '
        'btnSignature
        '
        Me.btnSignature.Enabled = False
        Me.btnSignature.Location = New System.Drawing.Point(375, 54)
        Me.btnSignature.Name = "btnSignature"
        Me.btnSignature.Size = New System.Drawing.Size(100, 24)
        Me.btnSignature.TabIndex = 4
        Me.btnSignature.Text = "電子署名"
        Me.btnSignature.UseVisualStyleBackColor = True
        '
        'btnMessage
        '
        Me.btnMessage.Enabled = False
        Me.btnMessage.Location = New System.Drawing.Point(164, 204)
        Me.btnMessage.Name = "btnMessage"
        Me.btnMessage.Size = New System.Drawing.Size(100, 23)
        Me.btnMessage.TabIndex = 5
        Me.btnMessage.Text = "メッセージ一覧"
        Me.btnMessage.UseVisualStyleBackColor = True
        '
        'lblNotice1
        '
        Me.lblNotice1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNotice1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblNotice1.Location = New System.Drawing.Point(37, 9)
        Me.lblNotice1.Name = "lblNotice1"
        Me.lblNotice1.Size = New System.Drawing.Size(416, 32)
        Me.lblNotice1.TabIndex = 0
        Me.lblNotice1.Text = "ゆりかご倶楽部で作成した電子申請用データ（xtxファイル）のダウンロードはお済みで" & _
            "しょうか？"
        '
        'stbLoginInfo
        '
        Me.stbLoginInfo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold)
        Me.stbLoginInfo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslLoginInfo})
        Me.stbLoginInfo.Location = New System.Drawing.Point(0, 238)
        Me.stbLoginInfo.Name = "stbLoginInfo"
        Me.stbLoginInfo.Size = New System.Drawing.Size(490, 22)
        Me.stbLoginInfo.SizingGrip = False
        Me.stbLoginInfo.TabIndex = 0
        '
        'tslLoginInfo
        '
        Me.tslLoginInfo.Name = "tslLoginInfo"
        Me.tslLoginInfo.Size = New System.Drawing.Size(177, 17)
        Me.tslLoginInfo.Text = "ログイン中：1234567890123456"
        '
        'gpbDataInfo
        '
        Me.gpbDataInfo.Controls.Add(Me.lblSignature2)
        Me.gpbDataInfo.Controls.Add(Me.lblSignature1)
        Me.gpbDataInfo.Controls.Add(Me.lblTetsuzuki2)
        Me.gpbDataInfo.Controls.Add(Me.lblNozeisha2)
        Me.gpbDataInfo.Controls.Add(Me.lblTetsuzuki1)
        Me.gpbDataInfo.Controls.Add(Me.lblNozeisha1)
        Me.gpbDataInfo.Location = New System.Drawing.Point(16, 108)
        Me.gpbDataInfo.Name = "gpbDataInfo"
        Me.gpbDataInfo.Size = New System.Drawing.Size(460, 87)
        Me.gpbDataInfo.TabIndex = 0
        Me.gpbDataInfo.TabStop = False
        Me.gpbDataInfo.Text = "申請情報"
        '
        'lblSignature2
        '
        Me.lblSignature2.AutoEllipsis = True
        Me.lblSignature2.Location = New System.Drawing.Point(75, 64)
        Me.lblSignature2.MaximumSize = New System.Drawing.Size(380, 12)
        Me.lblSignature2.Name = "lblSignature2"
        Me.lblSignature2.Size = New System.Drawing.Size(380, 12)
        Me.lblSignature2.TabIndex = 0
        Me.lblSignature2.Text = "0"
        '
        'lblSignature1
        '
        Me.lblSignature1.AutoSize = True
        Me.lblSignature1.Location = New System.Drawing.Point(22, 64)
        Me.lblSignature1.Name = "lblSignature1"
        Me.lblSignature1.Size = New System.Drawing.Size(47, 12)
        Me.lblSignature1.TabIndex = 0
        Me.lblSignature1.Text = "署名数："
        '
        'lblTetsuzuki2
        '
        Me.lblTetsuzuki2.AutoEllipsis = True
        Me.lblTetsuzuki2.Location = New System.Drawing.Point(75, 42)
        Me.lblTetsuzuki2.MaximumSize = New System.Drawing.Size(380, 12)
        Me.lblTetsuzuki2.Name = "lblTetsuzuki2"
        Me.lblTetsuzuki2.Size = New System.Drawing.Size(380, 12)
        Me.lblTetsuzuki2.TabIndex = 0
        Me.lblTetsuzuki2.Text = "普通法人の確定申告（青色）"
        '
        'lblNozeisha2
        '
        Me.lblNozeisha2.AutoEllipsis = True
        Me.lblNozeisha2.Location = New System.Drawing.Point(75, 20)
        Me.lblNozeisha2.MaximumSize = New System.Drawing.Size(380, 12)
        Me.lblNozeisha2.Name = "lblNozeisha2"
        Me.lblNozeisha2.Size = New System.Drawing.Size(380, 12)
        Me.lblNozeisha2.TabIndex = 0
        Me.lblNozeisha2.Text = "山田太郎"
        '
        'lblTetsuzuki1
        '
        Me.lblTetsuzuki1.AutoSize = True
        Me.lblTetsuzuki1.Location = New System.Drawing.Point(22, 42)
        Me.lblTetsuzuki1.Name = "lblTetsuzuki1"
        Me.lblTetsuzuki1.Size = New System.Drawing.Size(47, 12)
        Me.lblTetsuzuki1.TabIndex = 0
        Me.lblTetsuzuki1.Text = "手続名："
        '
        'lblNozeisha1
        '
        Me.lblNozeisha1.AutoSize = True
        Me.lblNozeisha1.Location = New System.Drawing.Point(22, 20)
        Me.lblNozeisha1.Name = "lblNozeisha1"
        Me.lblNozeisha1.Size = New System.Drawing.Size(47, 12)
        Me.lblNozeisha1.TabIndex = 0
        Me.lblNozeisha1.Text = "納税者："
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(19, 204)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(100, 23)
        Me.btnHelp.TabIndex = 8
        Me.btnHelp.Text = "ヘルプ"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'frmDssMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(490, 260)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.gpbDataInfo)
        Me.Controls.Add(Me.stbLoginInfo)
        Me.Controls.Add(Me.lblNotice1)
        Me.Controls.Add(Me.btnMessage)
        Me.Controls.Add(Me.btnSignature)
        Me.Controls.Add(Me.txtUserIDNumber)
        Me.Controls.Add(Me.lblUserIDNumber)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.btnReference)
        Me.Controls.Add(Me.txtDataFile)
        Me.Controls.Add(Me.lblDataFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmDssMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.stbLoginInfo.ResumeLayout(False)
        Me.stbLoginInfo.PerformLayout()
        Me.gpbDataInfo.ResumeLayout(False)
        Me.gpbDataInfo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDataFile As System.Windows.Forms.Label
    Friend WithEvents txtDataFile As System.Windows.Forms.TextBox
    Friend WithEvents btnReference As System.Windows.Forms.Button
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents lblUserIDNumber As System.Windows.Forms.Label
    Friend WithEvents txtUserIDNumber As System.Windows.Forms.TextBox
    Friend WithEvents btnSignature As System.Windows.Forms.Button
    Friend WithEvents btnMessage As System.Windows.Forms.Button
    Friend WithEvents lblNotice1 As System.Windows.Forms.Label
    Friend WithEvents stbLoginInfo As System.Windows.Forms.StatusStrip
    Friend WithEvents tslLoginInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents gpbDataInfo As System.Windows.Forms.GroupBox
    Friend WithEvents lblTetsuzuki2 As System.Windows.Forms.Label
    Friend WithEvents lblNozeisha2 As System.Windows.Forms.Label
    Friend WithEvents lblTetsuzuki1 As System.Windows.Forms.Label
    Friend WithEvents lblNozeisha1 As System.Windows.Forms.Label
    Friend WithEvents lblSignature2 As System.Windows.Forms.Label
    Friend WithEvents lblSignature1 As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Button

End Class
