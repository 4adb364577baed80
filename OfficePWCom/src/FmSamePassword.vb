''' <summary>
''' Confirmation dialog: the caller sets pPassword1 and pPwCheck before ShowDialog and reads pCancel
''' afterwards. Load masks the input with * when pPwCheck is True and shows it plainly otherwise. A
''' mismatch and the cancel button both set pCancel True; only a match sets it False.
''' </summary>
Public Class FmSamePassword
    Public pPassword1 As String = ""
    Public pPwCheck As Boolean = True
    Public pCancel As Boolean = False

    Private Sub FmSamePassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If pPwCheck Then
            TbPassword.PasswordChar = "*"c
        Else
            TbPassword.PasswordChar = ControlChars.NullChar
        End If

    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        pCancel = True
        Close()
    End Sub

    Private Sub BtnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSet.Click
        Dim NotMatchPassword As String
        Dim RTITLE As String
        If System.Globalization.CultureInfo.CurrentCulture.ToString() = "ja-JP" Then
            NotMatchPassword = My.Resources.NotMatchPassword
            RTITLE = My.Resources.RTITLE
        Else
            NotMatchPassword = My.Resources.Resource_en.NotMatchPassword
            RTITLE = My.Resources.Resource_en.RTITLE
        End If

        ' Both sides are trimmed, so " abc" matches "abc ". This agrees with FmMain, which passes
        ' on the trimmed password.
        If TbPassword.Text.Trim <> pPassword1.Trim Then
            MessageBox.Show(Me, NotMatchPassword, RTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            pCancel = True
            Close()
            Return
        End If
        pCancel = False

        Close()
    End Sub
End Class
