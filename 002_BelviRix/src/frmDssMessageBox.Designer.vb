<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDssMessageBox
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDssMessageBox))
        Me.gpbMessageSelect = New System.Windows.Forms.GroupBox
        Me.optMessageSokuji = New System.Windows.Forms.RadioButton
        Me.optMessageJushin = New System.Windows.Forms.RadioButton
        Me.dgvMessageList = New System.Windows.Forms.DataGridView
        Me.txtMessage = New System.Windows.Forms.TextBox
        Me.lblSelectMsgTitle = New System.Windows.Forms.Label
        Me.dgvMessageInfo = New System.Windows.Forms.DataGridView
        Me.clmCaption = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmContents = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnLogout = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnTsuchisho = New System.Windows.Forms.Button
        Me.btnShinSeisyo = New System.Windows.Forms.Button
        Me.btnSaiJusin = New System.Windows.Forms.Button
        Me.stbLoginInfo = New System.Windows.Forms.StatusStrip
        Me.tslLoginInfo = New System.Windows.Forms.ToolStripStatusLabel
        Me.btnPrint = New System.Windows.Forms.Button
        Me.clmUnread = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmAcceptStatus = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmUserID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmUserName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmProcedureName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmAcceptDate = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmAcceptNo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmStoreDate = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmFilePath = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.gpbMessageSelect.SuspendLayout()
        CType(Me.dgvMessageList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvMessageInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gpbMessageSelect
        '
        Me.gpbMessageSelect.Controls.Add(Me.optMessageSokuji)
        Me.gpbMessageSelect.Controls.Add(Me.optMessageJushin)
        Me.gpbMessageSelect.Location = New System.Drawing.Point(12, 21)
        Me.gpbMessageSelect.Name = "gpbMessageSelect"
        Me.gpbMessageSelect.Size = New System.Drawing.Size(173, 43)
        Me.gpbMessageSelect.TabIndex = 0
        Me.gpbMessageSelect.TabStop = False
        Me.gpbMessageSelect.Text = "メッセージの選択"
        '
        'optMessageSokuji
        '
        Me.optMessageSokuji.AutoSize = True
        Me.optMessageSokuji.Location = New System.Drawing.Point(93, 16)
        Me.optMessageSokuji.Name = "optMessageSokuji"
        Me.optMessageSokuji.Size = New System.Drawing.Size(71, 16)
        Me.optMessageSokuji.TabIndex = 1
        Me.optMessageSokuji.Text = "即時通知"
        Me.optMessageSokuji.UseVisualStyleBackColor = True
        '
        'optMessageJushin
        '
        Me.optMessageJushin.AutoSize = True
        Me.optMessageJushin.Location = New System.Drawing.Point(16, 16)
        Me.optMessageJushin.Name = "optMessageJushin"
        Me.optMessageJushin.Size = New System.Drawing.Size(71, 16)
        Me.optMessageJushin.TabIndex = 0
        Me.optMessageJushin.Text = "受信通知"
        Me.optMessageJushin.UseVisualStyleBackColor = True
        '
        'dgvMessageList
        '
        Me.dgvMessageList.AllowUserToAddRows = False
        Me.dgvMessageList.AllowUserToDeleteRows = False
        Me.dgvMessageList.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMessageList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvMessageList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvMessageList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmUnread, Me.clmAcceptStatus, Me.clmUserID, Me.clmUserName, Me.clmProcedureName, Me.clmAcceptDate, Me.clmAcceptNo, Me.clmStoreDate, Me.clmFilePath})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvMessageList.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvMessageList.Location = New System.Drawing.Point(12, 70)
        Me.dgvMessageList.MultiSelect = False
        Me.dgvMessageList.Name = "dgvMessageList"
        Me.dgvMessageList.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMessageList.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvMessageList.RowHeadersVisible = False
        Me.dgvMessageList.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvMessageList.RowTemplate.Height = 21
        Me.dgvMessageList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvMessageList.Size = New System.Drawing.Size(790, 116)
        Me.dgvMessageList.StandardTab = True
        Me.dgvMessageList.TabIndex = 1
        '
        'txtMessage
        '
        Me.txtMessage.BackColor = System.Drawing.SystemColors.Window
        Me.txtMessage.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMessage.Location = New System.Drawing.Point(12, 235)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.ReadOnly = True
        Me.txtMessage.Size = New System.Drawing.Size(287, 258)
        Me.txtMessage.TabIndex = 5
        Me.txtMessage.TabStop = False
        '
        'lblSelectMsgTitle
        '
        Me.lblSelectMsgTitle.AutoSize = True
        Me.lblSelectMsgTitle.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSelectMsgTitle.Location = New System.Drawing.Point(10, 214)
        Me.lblSelectMsgTitle.Name = "lblSelectMsgTitle"
        Me.lblSelectMsgTitle.Size = New System.Drawing.Size(126, 14)
        Me.lblSelectMsgTitle.TabIndex = 0
        Me.lblSelectMsgTitle.Text = "選択メッセージの内容"
        '
        'dgvMessageInfo
        '
        Me.dgvMessageInfo.AllowUserToAddRows = False
        Me.dgvMessageInfo.AllowUserToDeleteRows = False
        Me.dgvMessageInfo.AllowUserToResizeRows = False
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMessageInfo.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvMessageInfo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvMessageInfo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmCaption, Me.clmContents})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvMessageInfo.DefaultCellStyle = DataGridViewCellStyle5
        Me.dgvMessageInfo.Location = New System.Drawing.Point(299, 235)
        Me.dgvMessageInfo.Name = "dgvMessageInfo"
        Me.dgvMessageInfo.ReadOnly = True
        Me.dgvMessageInfo.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMessageInfo.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.dgvMessageInfo.RowHeadersVisible = False
        Me.dgvMessageInfo.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvMessageInfo.RowTemplate.Height = 21
        Me.dgvMessageInfo.Size = New System.Drawing.Size(503, 258)
        Me.dgvMessageInfo.StandardTab = True
        Me.dgvMessageInfo.TabIndex = 6
        '
        'clmCaption
        '
        Me.clmCaption.HeaderText = "項目"
        Me.clmCaption.MinimumWidth = 200
        Me.clmCaption.Name = "clmCaption"
        Me.clmCaption.ReadOnly = True
        Me.clmCaption.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmCaption.Width = 200
        '
        'clmContents
        '
        Me.clmContents.HeaderText = "内容"
        Me.clmContents.MinimumWidth = 300
        Me.clmContents.Name = "clmContents"
        Me.clmContents.ReadOnly = True
        Me.clmContents.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmContents.Width = 300
        '
        'btnLogout
        '
        Me.btnLogout.Enabled = False
        Me.btnLogout.Location = New System.Drawing.Point(560, 509)
        Me.btnLogout.Name = "btnLogout"
        Me.btnLogout.Size = New System.Drawing.Size(100, 24)
        Me.btnLogout.TabIndex = 8
        Me.btnLogout.Text = "ログアウト"
        Me.btnLogout.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(683, 509)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 24)
        Me.btnClose.TabIndex = 9
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnTsuchisho
        '
        Me.btnTsuchisho.Enabled = False
        Me.btnTsuchisho.Location = New System.Drawing.Point(548, 192)
        Me.btnTsuchisho.Name = "btnTsuchisho"
        Me.btnTsuchisho.Size = New System.Drawing.Size(110, 24)
        Me.btnTsuchisho.TabIndex = 3
        Me.btnTsuchisho.Text = "通知書取得"
        Me.btnTsuchisho.UseVisualStyleBackColor = True
        '
        'btnShinSeisyo
        '
        Me.btnShinSeisyo.Enabled = False
        Me.btnShinSeisyo.Location = New System.Drawing.Point(674, 192)
        Me.btnShinSeisyo.Name = "btnShinSeisyo"
        Me.btnShinSeisyo.Size = New System.Drawing.Size(110, 24)
        Me.btnShinSeisyo.TabIndex = 4
        Me.btnShinSeisyo.Text = "申請等証明書取得"
        Me.btnShinSeisyo.UseVisualStyleBackColor = True
        '
        'btnSaiJusin
        '
        Me.btnSaiJusin.Enabled = False
        Me.btnSaiJusin.Location = New System.Drawing.Point(422, 192)
        Me.btnSaiJusin.Name = "btnSaiJusin"
        Me.btnSaiJusin.Size = New System.Drawing.Size(110, 24)
        Me.btnSaiJusin.TabIndex = 2
        Me.btnSaiJusin.Text = "再受信"
        Me.btnSaiJusin.UseVisualStyleBackColor = True
        '
        'stbLoginInfo
        '
        Me.stbLoginInfo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslLoginInfo})
        Me.stbLoginInfo.Location = New System.Drawing.Point(0, 546)
        Me.stbLoginInfo.Name = "stbLoginInfo"
        Me.stbLoginInfo.Size = New System.Drawing.Size(814, 22)
        Me.stbLoginInfo.SizingGrip = False
        Me.stbLoginInfo.TabIndex = 0
        '
        'tslLoginInfo
        '
        Me.tslLoginInfo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold)
        Me.tslLoginInfo.Name = "tslLoginInfo"
        Me.tslLoginInfo.Size = New System.Drawing.Size(177, 17)
        Me.tslLoginInfo.Text = "ログイン中：1234567890123456"
        '
        'btnPrint
        '
        Me.btnPrint.Enabled = False
        Me.btnPrint.Location = New System.Drawing.Point(437, 509)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(100, 24)
        Me.btnPrint.TabIndex = 7
        Me.btnPrint.Text = "印刷"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'clmUnread
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.clmUnread.DefaultCellStyle = DataGridViewCellStyle7
        Me.clmUnread.HeaderText = "既"
        Me.clmUnread.MinimumWidth = 25
        Me.clmUnread.Name = "clmUnread"
        Me.clmUnread.ReadOnly = True
        Me.clmUnread.Width = 25
        '
        'clmAcceptStatus
        '
        Me.clmAcceptStatus.HeaderText = "受信結果"
        Me.clmAcceptStatus.MinimumWidth = 76
        Me.clmAcceptStatus.Name = "clmAcceptStatus"
        Me.clmAcceptStatus.ReadOnly = True
        Me.clmAcceptStatus.Width = 76
        '
        'clmUserID
        '
        Me.clmUserID.HeaderText = "利用者識別番号"
        Me.clmUserID.MinimumWidth = 102
        Me.clmUserID.Name = "clmUserID"
        Me.clmUserID.ReadOnly = True
        Me.clmUserID.Width = 102
        '
        'clmUserName
        '
        Me.clmUserName.HeaderText = "納税者"
        Me.clmUserName.MinimumWidth = 98
        Me.clmUserName.Name = "clmUserName"
        Me.clmUserName.ReadOnly = True
        Me.clmUserName.Width = 98
        '
        'clmProcedureName
        '
        Me.clmProcedureName.HeaderText = "手続き名"
        Me.clmProcedureName.MinimumWidth = 117
        Me.clmProcedureName.Name = "clmProcedureName"
        Me.clmProcedureName.ReadOnly = True
        Me.clmProcedureName.Width = 117
        '
        'clmAcceptDate
        '
        Me.clmAcceptDate.HeaderText = "受付日時"
        Me.clmAcceptDate.MinimumWidth = 112
        Me.clmAcceptDate.Name = "clmAcceptDate"
        Me.clmAcceptDate.ReadOnly = True
        Me.clmAcceptDate.Width = 112
        '
        'clmAcceptNo
        '
        Me.clmAcceptNo.HeaderText = "受付番号"
        Me.clmAcceptNo.MinimumWidth = 126
        Me.clmAcceptNo.Name = "clmAcceptNo"
        Me.clmAcceptNo.ReadOnly = True
        Me.clmAcceptNo.Width = 126
        '
        'clmStoreDate
        '
        Me.clmStoreDate.HeaderText = "メッセージ発行日時"
        Me.clmStoreDate.MinimumWidth = 111
        Me.clmStoreDate.Name = "clmStoreDate"
        Me.clmStoreDate.ReadOnly = True
        Me.clmStoreDate.Width = 111
        '
        'clmFilePath
        '
        Me.clmFilePath.HeaderText = "ファイルパス"
        Me.clmFilePath.Name = "clmFilePath"
        Me.clmFilePath.ReadOnly = True
        Me.clmFilePath.Visible = False
        '
        'frmDssMessageBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(814, 568)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.stbLoginInfo)
        Me.Controls.Add(Me.btnSaiJusin)
        Me.Controls.Add(Me.btnShinSeisyo)
        Me.Controls.Add(Me.btnTsuchisho)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnLogout)
        Me.Controls.Add(Me.dgvMessageInfo)
        Me.Controls.Add(Me.lblSelectMsgTitle)
        Me.Controls.Add(Me.txtMessage)
        Me.Controls.Add(Me.dgvMessageList)
        Me.Controls.Add(Me.gpbMessageSelect)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmDssMessageBox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "メッセージボックス"
        Me.gpbMessageSelect.ResumeLayout(False)
        Me.gpbMessageSelect.PerformLayout()
        CType(Me.dgvMessageList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvMessageInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents gpbMessageSelect As System.Windows.Forms.GroupBox
    Friend WithEvents optMessageSokuji As System.Windows.Forms.RadioButton
    Friend WithEvents optMessageJushin As System.Windows.Forms.RadioButton
    Friend WithEvents dgvMessageList As System.Windows.Forms.DataGridView
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents lblSelectMsgTitle As System.Windows.Forms.Label
    Friend WithEvents dgvMessageInfo As System.Windows.Forms.DataGridView
    Friend WithEvents btnLogout As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnTsuchisho As System.Windows.Forms.Button
    Friend WithEvents btnShinSeisyo As System.Windows.Forms.Button
    Friend WithEvents btnSaiJusin As System.Windows.Forms.Button
    Friend WithEvents stbLoginInfo As System.Windows.Forms.StatusStrip
    Friend WithEvents tslLoginInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents clmCaption As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmContents As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents clmUnread As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmAcceptStatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmUserID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmUserName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmProcedureName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmAcceptDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmAcceptNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmStoreDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmFilePath As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
