' Collects a named address pool, made of a start address, an end address and a mask, each typed
' into four numeric boxes. It then either issues the pool as an "ip nat pool" command and grades
' it against stored lab answers, or rewrites an existing nat_pool row. The constructor's mode
' string picks the path: "a" adds and "e" edits, and in edit mode the Load handler splits the
' '#'-joined record into the boxes. KeyPress, TextChanged and KeyDown handlers chain the twelve
' boxes so that focus moves forward on a full octet or the Right arrow, and back on Left.
' butok_Click validates and dispatches, while checkfor_userans, checkfor_corans and
' update_labanswerstable share the connection con and the globals gintlabind and deviceused to
' mark answers and lab success.
Imports System.Data.OleDb
Public Class frmnataddaddresspool
    Dim strnataddr As String
    ''' <summary>
    ''' Mode flag compared against "a" (add) and "e" (edit); any other value makes butok_Click
    ''' validate but save nothing.
    ''' </summary>
    Dim strtmpnat As String
    ''' <summary>
    ''' Both values are stored here before Load runs, because the Load handler reads them to prefill
    ''' the boxes in edit mode.
    ''' </summary>
    Public Sub New(ByVal strnatadd As String, ByVal strtmpnat1 As String)
        InitializeComponent()
        strnataddr = strnatadd
        strtmpnat = strtmpnat1
    End Sub
    ''' <summary>
    ''' Right arrow moves to the second octet; Left is not handled because nothing precedes this
    ''' box.
    ''' </summary>
    Private Sub txtipadd1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Swallows every character that is neither a digit nor a control character. Backspace still
    ''' works, but letters, dots and spaces never reach the box. Pasted text does not pass through
    ''' this handler.
    ''' </summary>
    Private Sub txtipadd1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd1.KeyPress
        If (Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' The octet is checked only once it reaches three characters. "192" moves focus on to
    ''' txtipadd2, while "300" shows a message, clears the box and keeps focus there. One- or
    ''' two-digit entries are only checked again when butok_Click passes the joined address to
    ''' CheckValidate. Clearing the box raises this event again with length 0, which does nothing.
    ''' </summary>
    Private Sub txtipadd1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd1.TextChanged
        If Len(txtipadd1.Text) >= 3 Then
            If Val(txtipadd1.Text) >= 0 And Val(txtipadd1.Text) <= 255 Then
                txtipadd2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtipadd1.Text = ""
                txtipadd1.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Middle boxes send Right to the next box and Left to the previous one, forming a single chain
    ''' across all twelve boxes.
    ''' </summary>
    Private Sub txtipadd2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same digit-and-control-only filter as the first octet.
    ''' </summary>
    Private Sub txtipadd2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd2.KeyPress
        If (Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
        Exit Sub

    End Sub
    ''' <summary>
    ''' Same three-digit 0–255 rule; a valid octet such as "010" advances to txtipadd3.
    ''' </summary>
    Private Sub txtipadd2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd2.TextChanged
        If Len(txtipadd2.Text) >= 3 Then
            If Val(txtipadd2.Text) >= 0 And Val(txtipadd2.Text) <= 255 Then
                txtipadd3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtipadd2.Text = ""
                txtipadd2.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Right goes on to the last start-address octet, Left back to the second.
    ''' </summary>
    Private Sub txtipadd3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same keystroke filter as the other octet boxes.
    ''' </summary>
    Private Sub txtipadd3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd3.KeyPress
        If (Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
        Exit Sub

    End Sub
    ''' <summary>
    ''' A full valid third octet advances to txtipadd4.
    ''' </summary>
    Private Sub txtipadd3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd3.TextChanged
        If Len(txtipadd3.Text) >= 3 Then
            If Val(txtipadd3.Text) >= 0 And Val(txtipadd3.Text) <= 255 Then
                txtipadd4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtipadd3.Text = ""
                txtipadd3.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Right from the last start-address octet crosses over to the first end-address box,
    ''' txtipadd5.
    ''' </summary>
    Private Sub txtipadd4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd4.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd5.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd3.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same keystroke filter as the other octet boxes.
    ''' </summary>
    Private Sub txtipadd4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd4.KeyPress
        If (Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
        Exit Sub

    End Sub
    ''' <summary>
    ''' A full valid fourth octet jumps straight to the end address.
    ''' </summary>
    Private Sub txtipadd4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd4.TextChanged
        If Len(txtipadd4.Text) >= 3 Then
            If Val(txtipadd4.Text) >= 0 And Val(txtipadd4.Text) <= 255 Then
                txtipadd5.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtipadd4.Text = ""
                txtipadd4.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Left from txtipadd5 returns to the last start-address octet, so the two addresses navigate
    ''' as one row.
    ''' </summary>
    Private Sub txtipadd5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd5.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd6.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd4.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same keystroke filter as the other octet boxes.
    ''' </summary>
    Private Sub txtipadd5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd5.KeyPress
        If (Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
        Exit Sub

    End Sub
    ''' <summary>
    ''' A full valid first end-address octet advances to txtipadd6.
    ''' </summary>
    Private Sub txtipadd5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd5.TextChanged
        If Len(txtipadd5.Text) >= 3 Then
            If Val(txtipadd5.Text) >= 0 And Val(txtipadd5.Text) <= 255 Then
                txtipadd6.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtipadd5.Text = ""
                txtipadd5.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Arrow navigation within the end address.
    ''' </summary>
    Private Sub txtipadd6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd6.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd7.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd5.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same keystroke filter as the other octet boxes.
    ''' </summary>
    Private Sub txtipadd6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd6.KeyPress
        If (Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
        Exit Sub

    End Sub
    ''' <summary>
    ''' A full valid octet advances to txtipadd7.
    ''' </summary>
    Private Sub txtipadd6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd6.TextChanged
        If Len(txtipadd6.Text) >= 3 Then
            If Val(txtipadd6.Text) >= 0 And Val(txtipadd6.Text) <= 255 Then
                txtipadd7.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtipadd6.Text = ""
                txtipadd6.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Arrow navigation within the end address.
    ''' </summary>
    Private Sub txtipadd7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd7.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd8.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd6.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same keystroke filter as the other octet boxes.
    ''' </summary>
    Private Sub txtipadd7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd7.KeyPress
        If (Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
        Exit Sub

    End Sub
    ''' <summary>
    ''' A full valid octet advances to txtipadd8.
    ''' </summary>
    Private Sub txtipadd7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd7.TextChanged
        If Len(txtipadd7.Text) >= 3 Then
            If Val(txtipadd7.Text) >= 0 And Val(txtipadd7.Text) <= 255 Then
                txtipadd8.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtipadd7.Text = ""
                txtipadd7.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Right leaves the end address for the first mask box.
    ''' </summary>
    Private Sub txtipadd8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd8.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubmask1.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd7.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same keystroke filter as the other octet boxes.
    ''' </summary>
    Private Sub txtipadd8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd8.KeyPress
        If (Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' A full valid last end-address octet moves focus into the mask.
    ''' </summary>
    Private Sub txtipadd8_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd8.TextChanged
        If Len(txtipadd8.Text) >= 3 Then
            If Val(txtipadd8.Text) >= 0 And Val(txtipadd8.Text) <= 255 Then
                txtsubmask1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtipadd8.Text = ""
                txtipadd8.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only Right is handled here, so Left from the first mask box does not return to txtipadd8.
    ''' </summary>
    Private Sub txtsubmask1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubmask1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubmask2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same keystroke filter as the address boxes.
    ''' </summary>
    Private Sub txtsubmask1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubmask1.KeyPress
        If (Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Mask octets use the same 0–255 rule and message as the addresses; "255" advances to
    ''' txtsubmask2.
    ''' </summary>
    Private Sub txtsubmask1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubmask1.TextChanged
        If Len(txtsubmask1.Text) >= 3 Then
            If Val(txtsubmask1.Text) >= 0 And Val(txtsubmask1.Text) <= 255 Then
                txtsubmask2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtsubmask1.Text = ""
                txtsubmask1.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Arrow navigation within the mask.
    ''' </summary>
    Private Sub txtsubmask2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubmask2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubmask3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtsubmask1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same keystroke filter as the address boxes.
    ''' </summary>
    Private Sub txtsubmask2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubmask2.KeyPress
        If (Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' A full valid octet advances to txtsubmask3.
    ''' </summary>
    Private Sub txtsubmask2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubmask2.TextChanged
        If Len(txtsubmask2.Text) >= 3 Then
            If Val(txtsubmask2.Text) >= 0 And Val(txtsubmask2.Text) <= 255 Then
                txtsubmask3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtsubmask2.Text = ""
                txtsubmask2.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Arrow navigation within the mask.
    ''' </summary>
    Private Sub txtsubmask3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubmask3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubmask4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtsubmask2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same keystroke filter as the address boxes.
    ''' </summary>
    Private Sub txtsubmask3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubmask3.KeyPress
        If (Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' A full valid octet advances to txtsubmask4.
    ''' </summary>
    Private Sub txtsubmask3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubmask3.TextChanged
        If Len(txtsubmask3.Text) >= 3 Then
            If Val(txtsubmask3.Text) >= 0 And Val(txtsubmask3.Text) <= 255 Then
                txtsubmask4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtsubmask3.Text = ""
                txtsubmask3.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Right from the last mask box moves to the OK button, which ends the chain.
    ''' </summary>
    Private Sub txtsubmask4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubmask4.KeyDown
        If e.KeyCode = Keys.Right Then
            butok.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtsubmask3.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same keystroke filter as the address boxes.
    ''' </summary>
    Private Sub txtsubmask4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubmask4.KeyPress
        If (Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' A full valid last mask octet moves focus to butok.
    ''' </summary>
    Private Sub txtsubmask4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubmask4.TextChanged
        If Len(txtsubmask4.Text) >= 3 Then
            If Val(txtsubmask4.Text) >= 0 And Val(txtsubmask4.Text) <= 255 Then
                butok.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtsubmask4.Text = ""
                txtsubmask4.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Closes without validating or saving; FormClosing still runs.
    ''' </summary>
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Clears the shared blnbutendis flag only when the close reason is UserClosing; any other
    ''' close reason leaves it as it was.
    ''' </summary>
    Private Sub frmnataddpool_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub

    ''' <summary>
    ''' If the pool name is empty, nothing is checked or saved and the form just closes. Otherwise
    ''' the name must pass condtocheck_poolname, each address or mask is joined from its four boxes
    ''' when any box is filled, and a start address then requires a valid end address and mask. Any
    ''' failed check returns before Me.Close, so the form stays open with focus on the offending
    ''' box.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim tmpipval, tmpcorrans As String
        Dim ipv4add1, ipv4add2, ipv4submask As String
        ipv4add1 = ""
        ipv4add2 = ""
        ipv4submask = ""
        If txtpoolname.Text <> "" Then
            If condtocheck_poolname(txtpoolname.Text) Then
            Else
                MsgBox("Invalid poolname", , "CYDEVEX")
                txtpoolname.Text = ""
                txtpoolname.Focus()
                Exit Sub
            End If
            ' The address is joined as soon as one box is filled, so boxes "10", "", "", "1" give
            ' "10...1", which goes to CheckValidate as is.
            If txtipadd1.Text <> "" Or txtipadd2.Text <> "" Or txtipadd3.Text <> "" Or txtipadd4.Text <> "" Then
                ipv4add1 = txtipadd1.Text + "." + txtipadd2.Text + "." + txtipadd3.Text + "." + txtipadd4.Text
            End If
            If txtipadd5.Text <> "" Or txtipadd6.Text <> "" Or txtipadd7.Text <> "" Or txtipadd8.Text <> "" Then
                ipv4add2 = txtipadd5.Text + "." + txtipadd6.Text + "." + txtipadd7.Text + "." + txtipadd8.Text
            End If
            If txtsubmask1.Text <> "" Or txtsubmask2.Text <> "" Or txtsubmask3.Text <> "" Or txtsubmask4.Text <> "" Then
                ipv4submask = txtsubmask1.Text + "." + txtsubmask2.Text + "." + txtsubmask3.Text + "." + txtsubmask4.Text
            End If

            ' When the start address is empty, the end address and mask are not checked here; the
            ' all-filled test in the add or edit branch then skips saving.
            If ipv4add1 <> "" Then
                If CheckValidate(ipv4add1) = False Then
                    MsgBox("invalid ip address", , "CYDEVEX")
                    txtipadd1.Focus()
                    Exit Sub
                End If
                If ipv4add2 <> "" Then
                    If CheckValidate(ipv4add2) = False Then
                        MsgBox("invalid ip address", , "CYDEVEX")
                        txtipadd5.Focus()
                        Exit Sub
                    End If
                Else
                    MsgBox("Please enter the end ip address", , "CYDEVEX")
                    txtipadd5.Focus()
                    Exit Sub
                End If
                If ipv4submask <> "" Then
                    If CheckValidate(ipv4submask) = False Then
                        MsgBox("invalid subnet mask address", , "CYDEVEX")
                        txtsubmask1.Focus()
                        Exit Sub
                    End If
                Else
                    MsgBox("Please enter mask address", , "CYDEVEX")
                    txtsubmask1.Focus()
                    Exit Sub
                End If

            End If
            If strtmpnat = "a" Then
                'add_natpooldetails
                If txtpoolname.Text <> "" And ipv4add1 <> "" And ipv4add2 <> "" And ipv4submask <> "" Then
                    prompt = "(config)#"
                    query_rec = "ip nat pool " + txtpoolname.Text + " " + ipv4add1 + " " + ipv4add2 + " netmask " + ipv4submask
                    multicmdlevelcheck2()
                    tmpcorrans = txtpoolname.Text + "#" + ipv4add1 + "#" + ipv4add2 + "#" + ipv4submask
                    checkfor_userans(tmpcorrans)
                End If
            ElseIf strtmpnat = "e" Then
                'edit_natpooldetails
                If txtpoolname.Text <> "" And ipv4add1 <> "" And ipv4add2 <> "" And ipv4submask <> "" Then
                    update_natpooldetails(ipv4add1, ipv4add2, ipv4submask)
                End If
            End If

        End If
        ' Reached after a successful add or edit, after an incomplete entry that saved nothing,
        ' and when the pool name was empty.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Resets gblnlabsuccess, then walks the answer rows for the current lab and device. Each row
    ''' whose column 3 equals tmpuservalue, ignoring case, gets userans set true. After each such
    ''' mark, checkfor_corans decides whether every row is now answered, and if so
    ''' update_labanswerstable records lab success. If nothing matches, gblnlabsuccess stays False.
    ''' </summary>
    Private Sub checkfor_userans(ByVal tmpuservalue As String)
        Dim str, str1, str2, str3, tmpcorrans As String
        gblnlabsuccess = False
        Dim tmpcmd As OleDbCommand
        Dim tmpdatareader As OleDbDataReader
        str = "select * from LabGUI_CorAnswers where labind=? and devname=?"
        tmpcmd = New OleDbCommand(str, con)
        tmpcmd.Parameters.AddWithValue("?", gintlabind)
        tmpcmd.Parameters.AddWithValue("?", deviceused)
        tmpdatareader = tmpcmd.ExecuteReader
        While tmpdatareader.Read
            str1 = tmpdatareader.Item(1)
            str2 = tmpdatareader.Item(2)
            str3 = tmpdatareader.Item(3)
            tmpcorrans = tmpdatareader.Item(5)
            If str1 = deviceused Then
                ' UCase on both sides lets "p1#…" match a stored "P1#…".
                If UCase(tmpuservalue) = UCase(str3) Then
                    ' The update matches on the corans column using the stored value str3, not the
                    ' user's casing.
                    str = "update LabGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?"
                    tmpcmd = New OleDbCommand(str, con)
                    tmpcmd.Parameters.AddWithValue("?", gintlabind)
                    tmpcmd.Parameters.AddWithValue("?", deviceused)
                    tmpcmd.Parameters.AddWithValue("?", str3)
                    tmpcmd.ExecuteNonQuery()
                    If checkfor_corans() Then
                        update_labanswerstable()
                    End If
                End If
            End If
        End While
        ' The reader is closed only after the loop ends.
        tmpdatareader.Close()
    End Sub
    ''' <summary>
    ''' Counts all answer rows for this lab and device, then counts those with userans set, and
    ''' returns True only when the two counts are equal. For example, 3 rows with 3 marked gives
    ''' True, and 3 rows with 2 marked gives False. With no rows both counts are 0, so it returns
    ''' True.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim str As String
        Dim tmpcmd As OleDbCommand
        Dim tmpdatareader As OleDbDataReader
        Dim intcount, intuserans As Integer
        str = "select count(*) from LabGUI_CorAnswers where labind=? and devname=?"
        tmpcmd = New OleDbCommand(str, con)
        tmpcmd.Parameters.AddWithValue("?", gintlabind)
        tmpcmd.Parameters.AddWithValue("?", deviceused)
        tmpdatareader = tmpcmd.ExecuteReader
        ' count(*) always yields exactly one row, so Read is called without checking its result.
        tmpdatareader.Read()
        intcount = tmpdatareader.Item(0)
        tmpdatareader.Close()

        str = "SELECT count(*) FROM LabGUI_CorAnswers where labind=? and userans = yes and devname=?"
        tmpcmd = New OleDbCommand(str, con)
        tmpcmd.Parameters.AddWithValue("?", gintlabind)
        tmpcmd.Parameters.AddWithValue("?", deviceused)
        tmpdatareader = tmpcmd.ExecuteReader()
        tmpdatareader.Read()
        intuserans = tmpdatareader.Item(0)
        tmpdatareader.Close()
        If intcount = intuserans Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
    ''' <summary>
    ''' Reads labsuccess for this lab and device. Only if it is not already set does it set
    ''' gblnlabsuccess True and write labsuccess=yes. When no row exists, blnlabsuccess keeps its
    ''' default False, so the global is still set and the update matches no row.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim str As String
        Dim blnlabsuccess As Boolean
        Dim tmpcmd As OleDbCommand
        Dim tmpdatareader As OleDbDataReader
        str = "select labsuccess from Lab_GUIAnswers where labind=? and devname=?"
        tmpcmd = New OleDbCommand(str, con)
        tmpcmd.Parameters.AddWithValue("?", gintlabind)
        tmpcmd.Parameters.AddWithValue("?", deviceused)
        tmpdatareader = tmpcmd.ExecuteReader()
        If tmpdatareader.HasRows Then
            tmpdatareader.Read()
            blnlabsuccess = tmpdatareader.Item(0)
        End If
        tmpdatareader.Close()
        If blnlabsuccess = False Then
            gblnlabsuccess = True
            str = "update Lab_GUIAnswers set labsuccess=yes where labind=? and devname=?"
            tmpcmd = New OleDbCommand(str, con)
            tmpcmd.Parameters.AddWithValue("?", gintlabind)
            tmpcmd.Parameters.AddWithValue("?", deviceused)
            tmpcmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Looks up the device index and takes the original pool name from strnataddr. It then rewrites
    ''' the nat_pool row matching that device and old name with the new name, start, end and mask,
    ''' so a renamed pool is updated in place. Finally it grades the new values the same way as the
    ''' add path.
    ''' </summary>
    Private Sub update_natpooldetails(ByVal ipv4add1 As String, ByVal ipv4add2 As String, ByVal ipv4submask As String)
        Dim tmpcmd As OleDbCommand
        Dim str As String
        Dim intdevindex As Integer
        Dim tmpuservalue As String
        intdevindex = functoret_devindex()
        Dim tmpsplitstr(), tmpipadd As String
        Dim tmpuseripadd, tmpmaskadd, tmpval As String
        tmpsplitstr = Split(strnataddr, "#")
        Dim tmppoolname As String
        tmppoolname = tmpsplitstr(0)
        tmpipadd = tmpsplitstr(1)
        tmpmaskadd = tmpsplitstr(2)
        tmpmaskadd = Trim(tmpmaskadd)
        ' These display calls refill the boxes from strnataddr. The values written below were
        ' already captured as arguments in butok_Click, so the refill does not change what is
        ' saved.
        display_maskadd(tmpmaskadd)
        tmpsplitstr = Split(tmpipadd, "-")
        tmpuseripadd = tmpsplitstr(0)
        tmpuseripadd = Trim(tmpuseripadd)
        displya_ipadd1(tmpuseripadd)
        tmpval = tmpsplitstr(1)
        tmpval = Trim(tmpval)
        display_ipadd2(tmpval)
        ' OleDb parameters are positional, so the AddWithValue calls below must follow the order
        ' of the question marks: the four new values, then dev_ref and the old pool name.
        str = "update nat_pool set pool_name=?,beg_in_global=?,end_in_global=?, subnet_mask=? where dev_ref=? and pool_name=?"
        tmpcmd = New OleDbCommand(str, con)
        tmpcmd.Parameters.AddWithValue("?", txtpoolname.Text)
        tmpcmd.Parameters.AddWithValue("?", ipv4add1)
        tmpcmd.Parameters.AddWithValue("?", ipv4add2)
        tmpcmd.Parameters.AddWithValue("?", ipv4submask)
        tmpcmd.Parameters.AddWithValue("?", intdevindex)
        tmpcmd.Parameters.AddWithValue("?", tmppoolname)
        tmpcmd.ExecuteNonQuery()

        tmpuservalue = txtpoolname.Text + "#" + ipv4add1 + "#" + ipv4add2 + "#" + ipv4submask
        checkfor_userans(tmpuservalue)
    End Sub
    ''' <summary>
    ''' Returns column 0 of the first row in the device table named by rdevtble whose dev_name
    ''' equals deviceused; with no match the function returns the Integer default 0.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim tmpcmd As OleDbCommand
        Dim tmprddata As OleDbDataReader
        Dim str As String
        ' The table name is concatenated because only values can be passed as parameters; dev_name
        ' itself is parameterized.
        str = "SELECT * from " & rdevtble & " where dev_name = ? "
        tmpcmd = New OleDbCommand(str, con)
        tmpcmd.Parameters.AddWithValue("?", deviceused)
        tmprddata = tmpcmd.ExecuteReader
        If tmprddata.HasRows Then
            tmprddata.Read()
            functoret_devindex = tmprddata.Item(0)
        End If
        tmprddata.Close()
    End Function
    ''' <summary>
    ''' Peels one character at a time off the front and accepts only ASCII letters and digits,
    ''' stopping at the first other character; the name must also be at most 40 characters. "Pool1"
    ''' passes and "my-pool" fails at '-'. An empty string fails because the loop never sets
    ''' tmpval_bln.
    ''' </summary>
    Private Function condtocheck_poolname(ByVal cmdval As String) As Boolean
        Dim temp As String
        Dim temp1 As Integer
        Dim tmpcmd As String
        Dim intlen As Integer
        Dim tmpval_bln As Boolean
        Dim i As Integer
        intlen = Len(cmdval)
        tmpcmd = cmdval
        For i = 1 To Len(cmdval)
            temp = Strings.Left(tmpcmd, 1)
            temp1 = Asc(temp)
            If (temp1 >= Asc("0") And temp1 <= Asc("9")) Or (temp1 >= Asc("A") And temp1 <= Asc("Z")) Or (temp1 >= Asc("a") And temp1 <= Asc("z")) Then
                tmpval_bln = True
            Else
                tmpval_bln = False
                Exit For
            End If
            ' Drops the character just checked so the next pass sees the following one.
            tmpcmd = Strings.Right(tmpcmd, Len(tmpcmd) - 1)
        Next
        ' The result is False unless both the length limit and the character test hold; e.g. a
        ' 41-character alphanumeric name fails.
        condtocheck_poolname = False
        If intlen <= 40 And tmpval_bln = True Then
            condtocheck_poolname = True
        End If
    End Function
    Private Sub frmnataddaddresspool_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If strtmpnat = "e" Then
            Dim tmpsplitstr(), tmpipadd As String
            Dim tmpuseripadd, tmpmaskadd, tmpval As String
            tmpsplitstr = Split(strnataddr, "#")
            txtpoolname.Text = tmpsplitstr(0)
            tmpipadd = tmpsplitstr(1)
            tmpmaskadd = tmpsplitstr(2)
            tmpmaskadd = Trim(tmpmaskadd)
            display_maskadd(tmpmaskadd)
            tmpsplitstr = Split(tmpipadd, "-")
            tmpuseripadd = tmpsplitstr(0)
            tmpuseripadd = Trim(tmpuseripadd)
            displya_ipadd1(tmpuseripadd)
            tmpval = tmpsplitstr(1)
            tmpval = Trim(tmpval)
            display_ipadd2(tmpval)
        End If
    End Sub
    ''' <summary>
    ''' Splits on '.' and fills the four start-address boxes from parts 0 to 3 when the split gives
    ''' more than one part; a string with no dot leaves the boxes untouched.
    ''' </summary>
    Private Sub displya_ipadd1(ByVal stripadd As String)
        Dim strarr() As String
        strarr = Split(stripadd, ".")
        If UBound(strarr) > 0 Then
            txtipadd1.Text = strarr(0)
            txtipadd2.Text = strarr(1)
            txtipadd3.Text = strarr(2)
            txtipadd4.Text = strarr(3)
        End If
    End Sub

    ''' <summary>
    ''' Same splitting rule as displya_ipadd1, but it fills the four end-address boxes.
    ''' </summary>
    Private Sub display_ipadd2(ByVal stripadd As String)
        Dim strarr() As String
        strarr = Split(stripadd, ".")
        If UBound(strarr) > 0 Then
            txtipadd5.Text = strarr(0)
            txtipadd6.Text = strarr(1)
            txtipadd7.Text = strarr(2)
            txtipadd8.Text = strarr(3)
        End If
    End Sub

    ''' <summary>
    ''' Same splitting rule, filling the four mask boxes; called before the address fills in both
    ''' Load and update_natpooldetails.
    ''' </summary>
    Private Sub display_maskadd(ByVal strmaskadd As String)
        Dim strarr() As String
        strarr = Split(strmaskadd, ".")
        If UBound(strarr) > 0 Then
            txtsubmask1.Text = strarr(0)
            txtsubmask2.Text = strarr(1)
            txtsubmask3.Text = strarr(2)
            txtsubmask4.Text = strarr(3)
        End If
    End Sub

End Class
