''' <summary>
''' A login dialog that checks the password typed for the current user ID through the shared e-Tax
''' communication object and reports the outcome to its caller as DialogResult. The result is OK on
''' success, Cancel on failure, error or the Cancel button, and Ignore when the message button is
''' pressed. The login data and communication instance come from the main form when the dialog is
''' constructed, so AppMain.MainForm must already hold them. Mode must be set before the form loads,
''' because Load reads it once.
''' </summary>
Public Class frmDssEtaxLogin
    Public Enum LOGIN_MODE As Integer
        STANDARD = 0
        MESSAGE = 1
    End Enum

    Private loginData As DssLoginData = AppMain.MainForm.loginData
    Private etaxCom As DssEtaxCommunication = loginData.EtaxCmmInstance

    Private m_Mode As LOGIN_MODE = LOGIN_MODE.STANDARD

#Region "プロパティ定義"


    Public Property Mode() As LOGIN_MODE
        Get
            Return m_Mode
        End Get
        Set(ByVal value As LOGIN_MODE)
            m_Mode = value
        End Set
    End Property
#End Region
    Private Sub frmDssEtaxLogin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The single-line If covers both statements after Then, so in MESSAGE mode the height
        ' stays as designed and the message button stays visible.
        If m_Mode = LOGIN_MODE.STANDARD Then Me.Height = 210 : btnMessage.Visible = False

        Me.lblUserIDNumber2.Text = loginData.UserIDNumber
    End Sub

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Dim MessageMng As DssMessageDialog
        Try
            ' The menu must be set up before the password is tried; if that fails, the dialog
            ' returns Cancel without attempting a login.
            If etaxCom.SetMainMenu(loginData.UserIDNumber) = False Then
                MessageMng = New DssMessageDialog
                MessageMng.ShowMessage("ID_010", etaxCom.ErrMessage, "", "", "")
                Me.DialogResult = DialogResult.Cancel
                Exit Sub
            End If

            ' The password is kept on the shared login data even if the login below fails.
            loginData.Password = txtPassword.Text

            Dim loginResult As Boolean = etaxCom.Login(loginData.UserIDNumber, loginData.Password)
            If loginResult = True Then

                etaxCom.IsLogin = True
                Me.DialogResult = DialogResult.OK
                ' A successful login can still carry a setting error; its message is shown, but
                ' the result stays OK.
                If (etaxCom.ErrCode = DssEtaxCommunication.constSetErr) AndAlso (Not String.IsNullOrEmpty(etaxCom.ErrMessage)) Then
                    MessageMng = New DssMessageDialog
                    MessageMng.ShowMessage("ID_010", etaxCom.ErrMessage, "", "", "")
                End If
            Else
                MessageMng = New DssMessageDialog
                MessageMng.ShowMessage("ID_007", etaxCom.ErrMessage, "", "", "")
                etaxCom.IsLogin = False
                Me.DialogResult = DialogResult.Cancel
            End If
        Catch exc As Exception
            MessageMng = New DssMessageDialog
            Dim msg As String = exc.Message
            ' The inner exception's message is appended in parentheses on a new line, so both
            ' causes appear in one dialog.
            If exc.InnerException IsNot Nothing Then msg &= vbCrLf & "(" & exc.InnerException.Message & ")"
            MessageMng.ShowMessage("ID_010", msg, "", "", "")
            etaxCom.IsLogin = False
            Me.DialogResult = DialogResult.Cancel
            Logger.PutLog("ログインエラー：[" & exc.Message & "]")
        End Try
    End Sub

    Private Sub btnMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMessage.Click
        ' Ignore lets the caller tell the message path apart from a plain cancel.
        Me.DialogResult = DialogResult.Ignore
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub txtPassword_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtPassword.TextChanged

    End Sub
End Class
