''' <summary>
''' Adds or edits a user account of the device in use (User Accounts/View): user name, password
''' twice and privilege level, sent as "username u privilege n secret p". Opened by
''' frmadditionaltask("ua"), which stays locked (blnbutendis) until this closes.
''' </summary>
Public Class frmadduseraccount

    Private Sub frmadduseraccount_Load(sender As Object, e As EventArgs) Handles Me.Load
        cboprevlevel.SelectedIndex = 0
    End Sub

    Private Sub butok_Click(sender As Object, e As EventArgs) Handles butok.Click
        If Trim(txtusername.Text) = "" Then
            MsgBox("Please enter the user name", 0, "CYDEVEX")
            txtusername.Focus()
            Exit Sub
        End If
        If txtnewpassword.Text = "" Then
            MsgBox("Please enter the password", 0, "CYDEVEX")
            txtnewpassword.Focus()
            Exit Sub
        End If
        If txtconfirmpassword.Text <> txtnewpassword.Text Then
            MsgBox("Newpassword and confirm password must be same", 0, "CYDEVEX")
            txtconfirmpassword.Focus()
            Exit Sub
        End If
        ifacetype = "nill"
        prompt = "(config)#"
        query_rec = "username " & Trim(txtusername.Text) & " privilege " & cboprevlevel.Text & " secret " & txtnewpassword.Text
        Dim strcmd As String = query_rec
        multicmdlevelcheck2()
        checkfor_useranswers(strcmd)
        Me.Close()
    End Sub

    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub cboprevlevel_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboprevlevel.KeyPress
        e.Handled = True
    End Sub

    Private Sub frmadduseraccount_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub
End Class
