''' <summary>
''' A modal two-choice dialog in which each choice button stores its SelNo value in m_SelectNumber,
''' sets DialogResult to OK and closes the form. The close button returns Cancel and leaves the
''' stored value unchanged, so callers check ShowDialog's result before reading SelectNumber.
''' </summary>
Public Class frmDssMenuEtaxMsgSelect
    Public Enum SelNo As Integer
        NinshoAri = 1
        NinshoNashi = 2
    End Enum
    ''' <summary>
    ''' Stays 0 when the dialog closes by Cancel or the close box, so read SelectNumber only after
    ''' DialogResult.OK.
    ''' </summary>
    Private m_SelectNumber As Integer
#Region "プロパティ定義"
    Public ReadOnly Property SelectNumber() As Integer
        Get
            Return m_SelectNumber
        End Get
    End Property

#End Region
    Private Sub btnMidoku_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMidoku.Click
        m_SelectNumber = SelNo.NinshoAri

        ' DialogResult is set before Close because ShowDialog hands this value back to the caller.
        Me.DialogResult = DialogResult.OK
        Close()

    End Sub

    Private Sub btnKidoku_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKidoku.Click
        m_SelectNumber = SelNo.NinshoNashi

        Me.DialogResult = DialogResult.OK
        Close()

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Leaves m_SelectNumber unchanged.
        Me.DialogResult = DialogResult.Cancel
        Close()

    End Sub
End Class
