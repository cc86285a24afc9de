<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDssEtaxLogin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDssEtaxLogin))
        Me.lblUserIDNumber1 = New System.Windows.Forms.Label()
        Me.lblUserIDNumber2 = New System.Windows.Forms.Label()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.btnLogin = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblNotice1 = New System.Windows.Forms.Label()
        Me.btnMessage = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblUserIDNumber1
        '
        Me.lblUserIDNumber1.AutoSize = True
        Me.lblUserIDNumber1.Location = New System.Drawing.Point(61, 75)
        Me.lblUserIDNumber1.Name = "lblUserIDNumber1"
        Me.lblUserIDNumber1.Size = New System.Drawing.Size(95, 12)
        Me.lblUserIDNumber1.TabIndex = 0
        Me.lblUserIDNumber1.Text = "利用者識別番号："
        '
        'lblUserIDNumber2
        '
        Me.lblUserIDNumber2.AutoSize = True
        Me.lblUserIDNumber2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUserIDNumber2.Location = New System.Drawing.Point(162, 75)
        Me.lblUserIDNumber2.Name = "lblUserIDNumber2"
        Me.lblUserIDNumber2.Size = New System.Drawing.Size(110, 12)
        Me.lblUserIDNumber2.TabIndex = 0
        Me.lblUserIDNumber2.Text = "123456789012345"
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(98, 105)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(59, 12)
        Me.lblPassword.TabIndex = 0
        Me.lblPassword.Text = "暗証番号："
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(162, 102)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(153, 19)
        Me.txtPassword.TabIndex = 1
        '
        'btnLogin
        '
        Me.btnLogin.Location = New System.Drawing.Point(84, 140)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(91, 23)
        Me.btnLogin.TabIndex = 2
        Me.btnLogin.Text = "ログイン"
        Me.btnLogin.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(193, 140)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(91, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblNotice1
        '
        Me.lblNotice1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNotice1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblNotice1.Location = New System.Drawing.Point(32, 9)
        Me.lblNotice1.Name = "lblNotice1"
        Me.lblNotice1.Size = New System.Drawing.Size(304, 35)
        Me.lblNotice1.TabIndex = 0
        Me.lblNotice1.Text = "電子申請をされる際にご利用いただいている暗証番号を入力し、ログインしてください。"
        '
        'btnMessage
        '
        Me.btnMessage.Location = New System.Drawing.Point(84, 169)
        Me.btnMessage.Name = "btnMessage"
        Me.btnMessage.Size = New System.Drawing.Size(200, 24)
        Me.btnMessage.TabIndex = 4
        Me.btnMessage.Text = "ログインせずにメッセージ一覧を表示"
        Me.btnMessage.UseVisualStyleBackColor = True
        '
        'frmDssEtaxLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(368, 207)
        Me.Controls.Add(Me.btnMessage)
        Me.Controls.Add(Me.lblNotice1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnLogin)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.lblUserIDNumber2)
        Me.Controls.Add(Me.lblUserIDNumber1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmDssEtaxLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "国税庁受付システムログイン"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblUserIDNumber1 As System.Windows.Forms.Label
    Friend WithEvents lblUserIDNumber2 As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblNotice1 As System.Windows.Forms.Label
    Friend WithEvents btnMessage As System.Windows.Forms.Button

End Class
