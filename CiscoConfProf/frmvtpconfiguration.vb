''' <summary>
''' Dialog that turns a chosen VTP mode, domain name and password into "vtp ..." commands. Each
''' command is handed to multicmdlevelcheck2 through the shared variables prompt and query_rec, and
''' only when dev_used_ind is 2. The domain and password are first checked by
''' condtocheck_domainname. Closing the form clears the shared flag blnisfrunning.
''' </summary>
Public Class frmvtpconfiguration
    Private Sub cbovtpmode_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbovtpmode.KeyPress
        ' Every keypress is discarded, so the mode can only be picked from the list.
        e.Handled = True
    End Sub
    Private Sub butok_Click(sender As Object, e As EventArgs) Handles butok.Click
        ' For any other dev_used_ind value, OK just closes the form.
        If dev_used_ind = 2 Then
            If cbovtpmode.Text <> "" Then
                ' Commands go out in a fixed order: mode, then domain, then password. prompt and
                ' query_rec must be set before each call.
                prompt = "(vlan)#"
                query_rec = "vtp " & cbovtpmode.Text
                multicmdlevelcheck2()
            End If
            If txtdomainname.Text <> "" Then
                Dim cond As Boolean
                cond = condtocheck_domainname(txtdomainname.Text)
                If Not cond Then
                    MsgBox("Enter valid domain name", , "CYDEVEX")
                    txtdomainname.Text = ""
                    txtdomainname.Focus()
                    ' Leaves the form open, but a mode command chosen above has already been sent.
                    Exit Sub
                End If
                prompt = "(vlan)#"
                query_rec = "vtp domain " & txtdomainname.Text
                multicmdlevelcheck2()
            End If
            If txtpassword.Text <> "" Then
                Dim cond As Boolean
                ' The password is checked with the same rule as the domain name.
                cond = condtocheck_domainname(txtpassword.Text)
                If Not cond Then
                    MsgBox("Enter valid domain name", , "CYDEVEX")
                    txtpassword.Text = ""
                    txtpassword.Focus()
                    Exit Sub
                End If
                prompt = "(vlan)#"
                query_rec = "vtp password " & txtpassword.Text
                multicmdlevelcheck2()
            End If
        End If
        Me.Close()
    End Sub
    Private Function condtocheck_domainname(cmdval As String) As Boolean
        Dim bl1 As Boolean, astr As String, frstchr As String, char_val As Integer, bl2 As Boolean
        Dim cmdlen As Integer, i As Integer
        cmdlen = Len(cmdval)
        astr = cmdval
        ' Each pass tests the first remaining character and then drops it. For "ab-c", the
        ' characters a and b pass, but '-' (45) fails and the loop stops.
        For i = 1 To Len(cmdval)
            frstchr = Strings.Left(astr, 1)
            char_val = Asc(frstchr)
            If (char_val >= 48 And char_val <= 57) Or (char_val >= 65 And char_val <= 90) Or (char_val >= 97 And char_val <= 122) Then
                bl1 = True
            Else
                bl1 = False
                Exit For
            End If
            astr = Strings.Right(astr, Len(astr) - 1)
        Next i
        bl2 = False
        ' Only letters and digits are accepted, up to 40 characters. An empty string skips the
        ' loop and returns False.
        If cmdlen <= 40 And bl1 Then
            bl2 = True
        End If
        Return bl2
    End Function
    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmvtpconfiguration_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                ' The flag is cleared only for this close reason.
                blnisfrunning = False
        End Select
    End Sub

    Private Sub frmvtpconfiguration_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Picks the first mode, so OK sends a mode command by default.
        cbovtpmode.SelectedIndex = 0
    End Sub
End Class
