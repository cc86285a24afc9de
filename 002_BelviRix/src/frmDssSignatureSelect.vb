''' <summary>
''' Dialog that sets the signing user on the certificate data shared with the main form, choosing
''' the nozeisha ID or, when present, the zeirishi ID; the caller reads DialogResult as OK or
''' Cancel.
''' </summary>
Public Class frmDssSignatureSelect
    Private certData As DssXTXCertData = AppMain.MainForm.certData

    Private Sub frmDssSignatureSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' With no zeirishi ID, that option is disabled and nozeisha is forced on.
        If String.IsNullOrEmpty(certData.ZeirishiID) Then
            Me.optZeirishi.Enabled = False
            Me.optNozeisha.Checked = True
        Else
            Me.optZeirishi.Select()
        End If

    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click

        If Me.optNozeisha.Checked Then
            certData.SigunatureUser = certData.NozeishaID
        Else
            certData.SigunatureUser = certData.ZeirishiID
        End If

        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub
End Class
