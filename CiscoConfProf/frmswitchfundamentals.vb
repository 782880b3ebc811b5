' Collects switch settings on one form (hostname, management IP address, mask, default gateway and
' per-interface options) and turns each filled-in field into command text plus an answer string
' that is graded against a lab answer table. Octet boxes accept only digits, move focus after
' three digits or on arrow keys, and reject values above 255. On load, the combo boxes are filled
' from the device, interface and VLAN tables, keyed by the index found for the shared deviceused
' name. On OK, each command is staged in the shared prompt and query_rec and passed to
' multicmdlevelcheck2. Then checkfor_userans marks matching answer rows, which can lead through
' checkfor_corans to update_labanswerstable flagging the lab as passed.
Imports System.Data.OleDb
Public Class frmswitchfundamentals
    ''' <summary>
    ''' Buffer of VLAN range commands built by butadd_Click and replayed by butok_Click. Load sizes
    ''' it to one empty slot, and each new entry fills the last slot and then grows the array by
    ''' one, so the final element is kept empty.
    ''' </summary>
    Dim strvlanrange() As String
    ''' <summary>
    ''' Arrow-key navigation across the four octet boxes: Right moves to the next box and Left to
    ''' the previous one. The first box has no Left target.
    ''' </summary>
    Private Sub txtipadd1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Rejects every keystroke that is neither a digit nor a control key, so the box can hold only
    ''' digits. Backspace still works because it counts as a control character.
    ''' </summary>
    Private Sub txtipadd1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd1.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Auto-advances once three characters are typed. For example, "192" passes the 0-255 test and
    ''' moves focus on, while "300" shows the message and empties the box. Two-digit values such as
    ''' "10" never trigger the jump, so the user moves on with Right or Tab.
    ''' </summary>
    Private Sub txtipadd1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd1.TextChanged
        If Len(txtipadd1.Text) >= 3 Then
            If Val(txtipadd1.Text) >= 0 And Val(txtipadd1.Text) <= 255 Then
                txtipadd2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                ' Clearing the text fires this handler again with length 0, which falls through
                ' the length test and does nothing.
                txtipadd1.Text = ""
                txtipadd1.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtipadd2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd1.Focus()
        End If
    End Sub
    Private Sub txtipadd2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd2.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Same three-digit advance and 0-255 check as the first octet, chaining focus to the third
    ''' box.
    ''' </summary>
    Private Sub txtipadd2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd2.TextChanged
        If Len(txtipadd2.Text) >= 3 Then
            If Val(txtipadd2.Text) >= 0 And Val(txtipadd2.Text) <= 255 Then
                txtipadd3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtipadd2.Text = ""
                txtipadd2.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtipadd3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd2.Focus()
        End If
    End Sub
    Private Sub txtipadd3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd3.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Third octet: a valid three-digit value hands focus to the last IP octet.
    ''' </summary>
    Private Sub txtipadd3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd3.TextChanged
        If Len(txtipadd3.Text) >= 3 Then
            If Val(txtipadd3.Text) >= 0 And Val(txtipadd3.Text) <= 255 Then
                txtipadd4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtipadd3.Text = ""
                txtipadd3.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Right from the last IP octet jumps straight to the first mask box, which runs the GotFocus
    ''' checks below.
    ''' </summary>
    Private Sub txtipadd4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtipadd3.Focus()
        ElseIf e.KeyCode = Keys.Right Then
            txtsubnetmask1.Focus()
        End If
    End Sub
    Private Sub txtipadd4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd4.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' A valid three-digit last octet moves focus into the first mask box. That triggers
    ''' txtsubnetmask1_GotFocus, which may fill a default mask.
    ''' </summary>
    Private Sub txtipadd4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd4.TextChanged
        If Len(txtipadd4.Text) >= 3 Then
            If Val(txtipadd4.Text) >= 0 And Val(txtipadd4.Text) <= 255 Then
                txtsubnetmask1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtipadd4.Text = ""
                txtipadd4.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Entering the mask area first requires all four IP octets to be non-empty. Checks run from
    ''' the first octet to the fourth, and the first empty one gets focus plus a message. Only after
    ''' all four pass is a class-based default mask proposed.
    ''' </summary>
    Private Sub txtsubnetmask1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubnetmask1.GotFocus
        If txtipadd1.Text = "" Then
            txtipadd1.Focus()
            MsgBox("invalid ip address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        ElseIf txtipadd2.Text = "" Then
            txtipadd2.Focus()
            MsgBox("invalid ip address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        ElseIf txtipadd3.Text = "" Then
            txtipadd3.Focus()
            MsgBox("invalid ip address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        ElseIf txtipadd4.Text = "" Then
            txtipadd4.Focus()
            MsgBox("invalid ip address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If
        ' The default is written only when all four mask boxes are empty, so a mask the user
        ' already typed, or one filled earlier, is never overwritten.
        If txtipadd4.Text <> "" And txtsubnetmask1.Text = "" And txtsubnetmask2.Text = "" And txtsubnetmask3.Text = "" And txtsubnetmask4.Text = "" Then
            Dim strintadd As String
            strintadd = txtipadd1.Text
            Dim strtmpstring() As String
            ' The octet box accepts only digits, so splitting on "." gives one element holding the
            ' whole first octet. The string is compared numerically below.
            strtmpstring = Split(strintadd, ".")
            If strtmpstring(0) >= 0 And strtmpstring(0) <= 127 Then
                ' Each "255" written here is three characters long, so it fires that box's
                ' TextChanged handler and moves focus to the next mask box. A class C address
                ' therefore ends with focus on the fourth mask box.
                txtsubnetmask1.Text = 255
                txtsubnetmask2.Text = 0
                txtsubnetmask3.Text = 0
                txtsubnetmask4.Text = 0
            ElseIf strtmpstring(0) >= 128 And strtmpstring(0) <= 191 Then
                txtsubnetmask1.Text = 255
                txtsubnetmask2.Text = 255
                txtsubnetmask3.Text = 0
                txtsubnetmask4.Text = 0
            ElseIf strtmpstring(0) >= 192 And strtmpstring(0) <= 223 Then
                txtsubnetmask1.Text = 255
                txtsubnetmask2.Text = 255
                txtsubnetmask3.Text = 255
                txtsubnetmask4.Text = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' The first mask box only handles Right, because Left has no mask box before it.
    ''' </summary>
    Private Sub txtsubnetmask1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubnetmask2.Focus()
        End If
    End Sub
    Private Sub txtsubnetmask1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask1.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Same three-digit advance rule as the IP octets, applied to the mask. Values are checked only
    ''' against 0-255, not against mask patterns.
    ''' </summary>
    Private Sub txtsubnetmask1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubnetmask1.TextChanged
        If Len(txtsubnetmask1.Text) >= 3 Then
            If Val(txtsubnetmask1.Text) >= 0 And Val(txtsubnetmask1.Text) <= 255 Then
                txtsubnetmask2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtsubnetmask1.Text = ""
                txtsubnetmask1.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtsubnetmask2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubnetmask3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtsubnetmask1.Focus()
        End If
    End Sub
    Private Sub txtsubnetmask2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask2.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
            Exit Sub
        End If
    End Sub
    Private Sub txtsubnetmask2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubnetmask2.TextChanged
        If Len(txtsubnetmask2.Text) >= 3 Then
            If Val(txtsubnetmask2.Text) >= 0 And Val(txtsubnetmask2.Text) <= 255 Then
                txtsubnetmask3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtsubnetmask2.Text = ""
                txtsubnetmask2.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtsubnetmask3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubnetmask4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtsubnetmask2.Focus()
        End If
    End Sub
    Private Sub txtsubnetmask3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask3.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
            Exit Sub
        End If
    End Sub
    Private Sub txtsubnetmask3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubnetmask3.TextChanged
        If Len(txtsubnetmask3.Text) >= 3 Then
            If Val(txtsubnetmask3.Text) >= 0 And Val(txtsubnetmask3.Text) <= 255 Then
                txtsubnetmask4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtsubnetmask3.Text = ""
                txtsubnetmask3.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' The last mask box only handles Left, because moving forward is done by TextChanged into the
    ''' interface combo.
    ''' </summary>
    Private Sub txtsubnetmask4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtsubnetmask3.Focus()
        End If
    End Sub
    Private Sub txtsubnetmask4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask4.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' A valid three-digit last mask octet moves focus to the interface selector, since the IP and
    ''' mask both apply to a chosen interface.
    ''' </summary>
    Private Sub txtsubnetmask4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubnetmask4.TextChanged
        If Len(txtsubnetmask4.Text) >= 3 Then
            If Val(txtsubnetmask4.Text) >= 0 And Val(txtsubnetmask4.Text) <= 255 Then
                cboselinterface.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtsubnetmask4.Text = ""
                txtsubnetmask4.Focus()
                Exit Sub
            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds and issues commands in a fixed order: hostname, IP address, default gateway, status,
    ''' duplex, speed, access VLAN, trunk encapsulation, access or trunk mode, port security,
    ''' buffered VLAN ranges, static MAC, and maximum MAC count. Each block runs only when its field
    ''' is filled. The form closes only if no check exits early.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim strcommandvalue, strintfname, strintfaddress, strintsubnetmask As String
        Dim strdefgateway, strcontentstring As String
        strintfname = ""
        strintfaddress = ""
        strintsubnetmask = ""
        strdefgateway = ""
        ' Resets the shared ifacetype before any command is staged, so nothing carries over from
        ' an earlier form.
        ifacetype = "nill"
        ' Commands are produced only when the shared dev_used_ind equals 2. Any other value shows
        ' a message and the form still closes.
        If dev_used_ind = 2 Then
            'to issue command for setting hostname
            'prompt --> if propmpt is (config)# or (config-if)# or (config-if-range)#,
            ' then only we have to search the text
            If txthostname.Text <> "" Then
                'checking for the condition of hostname
                If condfor_hostname(txthostname.Text) = False Then
                    MsgBox("Invalid hostname", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txthostname.Text = ""
                    txthostname.Focus()
                    Exit Sub
                End If
                ' Every command is issued by setting prompt to the mode it belongs to and
                ' query_rec to the command text, then calling multicmdlevelcheck2. The pair is
                ' reassigned before every call.
                prompt = "(config)#"
                query_rec = "hostname " & txthostname.Text
                multicmdlevelcheck2()
                ' The answer string for the hostname is the bare name, for example "SW1", matched
                ' case-insensitively in checkfor_userans.
                strcontentstring = txthostname.Text
                checkfor_userans(strcontentstring)
            End If
            'if user change the ip address then only this if conditin allows to enter and check for other condition
            'by this functionality even if we didnt change this ip address will nt be disp. in answer text to prevent that dis.
            If txtipadd1.Text <> "" Or txtipadd2.Text <> "" Or txtipadd3.Text <> "" Or txtipadd4.Text <> "" Then
                strintfaddress = txtipadd1.Text & "." & txtipadd2.Text & "." & txtipadd3.Text & "." & txtipadd4.Text
            End If
            If txtsubnetmask1.Text <> "" Or txtsubnetmask2.Text <> "" Or txtsubnetmask3.Text <> "" Or txtsubnetmask4.Text <> "" Then
                strintsubnetmask = txtsubnetmask1.Text & "." & txtsubnetmask2.Text & "." & txtsubnetmask3.Text & "." & txtsubnetmask4.Text
            End If
            If txtdefgate1.Text <> "" Or txtdefgate2.Text <> "" Or txtdefgate3.Text <> "" Or txtdefgate4.Text <> "" Then
                strdefgateway = txtdefgate1.Text & "." & txtdefgate2.Text & "." & txtdefgate3.Text & "." & txtdefgate4.Text
            End If
            ' IP checks run in this order: interface chosen, address valid, mask present, mask
            ' valid, address not already used. The first failure exits without closing the form.
            If strintfaddress <> "" Then
                If cboselinterface.Text = "" Then
                    MsgBox("Select interface", MsgBoxStyle.OkOnly, "CYDEVEX")
                    cboselinterface.Focus()
                    Exit Sub
                End If
                If CheckValidate(strintfaddress) = False Then
                    MsgBox("invalid ip address", MsgBoxStyle.OkOnly, "CYDEVEX")
                    Exit Sub
                End If
                If strintsubnetmask = "" Then
                    MsgBox("please enter mask address", MsgBoxStyle.OkOnly, "CYDEVEX")
                    Exit Sub
                End If
                If CheckValidate(strintsubnetmask) = False Then
                    MsgBox("Enter valid subnet mask", MsgBoxStyle.OkOnly, "CYDEVEX")
                    Exit Sub
                End If
                ' strintfname is still empty at this point, because it is filled only later by the
                ' per-interface blocks.
                If check_iprepeat(strintfaddress, deviceused, strintfname) = True Then
                    MsgBox("This address is already assigned to some other device,please choose another address", MsgBoxStyle.OkOnly, "CYDEVEX")
                    Exit Sub
                End If
                prompt = "(config)#"
                query_rec = "interface " & cboselinterface.Text
                multicmdlevelcheck2()
                prompt = "(config-if)#"
                query_rec = "ip address " & strintfaddress & " " & strintsubnetmask
                multicmdlevelcheck2()
                strcontentstring = cboselinterface.Text & "#" & strintfaddress & "#" & strintsubnetmask
                checkfor_userans(strcontentstring)
            End If
            ' The gateway is checked and issued independently of the interface fields, at global
            ' configuration level.
            If strdefgateway <> "" Then
                If CheckValidate(strdefgateway) = False Then
                    MsgBox("Enter valid default gateway address", MsgBoxStyle.OkOnly, "CYDEVEX")
                    Exit Sub
                End If
                prompt = "(config)#"
                query_rec = "ip default-gateway " & strdefgateway
                multicmdlevelcheck2()
                strcontentstring = strdefgateway
                checkfor_userans(strcontentstring)
            End If
            'to select interface for specing the status,duplex,speed,switchportmode 
            If cbointstatus.Text <> "" Then 'the command for interface status executes only if we select the interface 
                ' Each per-interface block re-enters the interface before its own command, so the
                ' blocks do not depend on each other's mode. With no interface selected, the block
                ' is skipped silently.
                strintfname = cboselinterface.Text
                If strintfname <> "" Then
                    prompt = "(config)#"
                    query_rec = "interface " & strintfname
                    multicmdlevelcheck2()
                    prompt = "(config-if)#"
                    ' Only the exact texts "Enable" and "Disable" issue a command. Any other
                    ' status text enters the interface and stops there.
                    If cbointstatus.Text = "Enable" Then
                        query_rec = "no shutdown"
                        multicmdlevelcheck2()
                        strcontentstring = strintfname & "#Enable"
                        checkfor_userans(strcontentstring)
                    ElseIf cbointstatus.Text = "Disable" Then
                        query_rec = "shutdown"
                        multicmdlevelcheck2()
                        strcontentstring = strintfname & "#Disable"
                        checkfor_userans(strcontentstring)
                    End If
                End If
            End If
            ' The duplex answer string is interface plus the chosen text, for example
            ' "FastEthernet0/1#full".
            If cboduplextype.Text <> "" Then
                strintfname = cboselinterface.Text
                If strintfname <> "" Then
                    prompt = "(config)#"
                    query_rec = "interface " & strintfname
                    multicmdlevelcheck2()
                    prompt = "(config-if)#"
                    query_rec = "duplex " & cboduplextype.Text
                    multicmdlevelcheck2()
                    strcontentstring = strintfname & "#" & cboduplextype.Text
                    checkfor_userans(strcontentstring)
                End If
            End If
            If cbospeed.Text <> "" Then
                strintfname = cboselinterface.Text
                If strintfname <> "" Then
                    prompt = "(config)#"
                    query_rec = "interface " & strintfname
                    multicmdlevelcheck2()
                    prompt = "(config-if)#"
                    query_rec = "speed " & cbospeed.Text
                    multicmdlevelcheck2()
                    strcontentstring = strintfname & "#" & cbospeed.Text
                    checkfor_userans(strcontentstring)
                End If
            End If
            If cboswportvlan.Text <> "" Then
                strintfname = cboselinterface.Text
                If strintfname <> "" Then
                    prompt = "(config)#"
                    query_rec = "interface " & strintfname
                    multicmdlevelcheck2()
                    prompt = "(config-if)#"
                    query_rec = "switchport access vlan " & cboswportvlan.Text
                    multicmdlevelcheck2()
                    strcontentstring = strintfname & "#" & cboswportvlan.Text
                    checkfor_userans(strcontentstring)
                End If
            End If
            If cboswportencap.Text <> "" Then
                strintfname = cboselinterface.Text
                If strintfname <> "" Then
                    prompt = "(config)#"
                    query_rec = "interface " & strintfname
                    multicmdlevelcheck2()
                    prompt = "(config-if)#"
                    query_rec = "switchport trunk encapsulation " & cboswportencap.Text
                    multicmdlevelcheck2()
                    strcontentstring = strintfname & "#" & cboswportencap.Text
                    checkfor_userans(strcontentstring)
                End If
            End If
            ' The access and trunk checks are separate Ifs, so each checked radio button issues
            ' its own mode command and answer.
            If rdoaccess.Checked = True Then
                strintfname = cboselinterface.Text
                If strintfname <> "" Then
                    prompt = "(config)#"
                    query_rec = "interface " & strintfname
                    multicmdlevelcheck2()
                    prompt = "(config-if)#"
                    query_rec = "switchport mode access"
                    multicmdlevelcheck2()
                    strcontentstring = strintfname & "#" & "access"
                    checkfor_userans(strcontentstring)
                End If
            End If
            If rdotrunk.Checked = True Then
                If cboselinterface.Text <> "" Then
                    strintfname = cboselinterface.Text
                    prompt = "(config)#"
                    query_rec = "interface " & strintfname
                    multicmdlevelcheck2()
                    prompt = "(config-if)#"
                    query_rec = "switchport mode trunk"
                    multicmdlevelcheck2()
                    strcontentstring = strintfname & "#" & "trunk"
                    checkfor_userans(strcontentstring)
                End If
            End If
            ' Port security is answered with the fixed suffix "port-security" after the interface
            ' name.
            If chkportsec.Checked = True Then
                If cboselinterface.Text <> "" Then
                    strintfname = cboselinterface.Text
                    prompt = "(config)#"
                    query_rec = "interface " & strintfname
                    multicmdlevelcheck2()
                    prompt = "(config-if)#"
                    query_rec = "switchport port-security"
                    multicmdlevelcheck2()
                    strcontentstring = strintfname & "#" & "port-security"
                    checkfor_userans(strcontentstring)
                End If
            End If
            ' UBound(strvlanrange) > 0 means at least one range was stored, because of the
            ' trailing empty slot. With two ranges added, UBound is 2 and indexes 0 and 1 are
            ' replayed.
            If lstvlanintrange.Items.Count > 0 Then
                If UBound(strvlanrange) > 0 Then
                    Dim strtmpvariable() As String
                    For i As Integer = 0 To UBound(strvlanrange) - 1
                        ' Each entry looks like "interface range FastEthernet 0/1 - 5#10". Part 0
                        ' is the range command and part 1 is the VLAN number.
                        strtmpvariable = Split(strvlanrange(i), "#")
                        ' ifacetype is reset before every range so each replay starts from the
                        ' same state.
                        ifacetype = "nill"
                        prompt = "(config)#"
                        query_rec = strtmpvariable(0)
                        multicmdlevelcheck2()
                        ' VLAN assignment for a range is issued at the interface-range prompt
                        ' rather than "(config-if)#". These replays are not graded here, because
                        ' butadd_Click already graded them.
                        prompt = "(config-if-range)#"
                        query_rec = "switchport access vlan " & strtmpvariable(1)
                        multicmdlevelcheck2()
                    Next
                End If
            End If
            ' The MAC address is validated before the interface check, and an invalid address is
            ' cleared so the user retypes it.
            If txtmacadd.Text <> "" Then
                If condfor_macaddr(txtmacadd.Text) = False Then
                    MsgBox("Invalid MAC address", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtmacadd.Text = ""
                    txtmacadd.Focus()
                    Exit Sub
                End If
                If cboselinterface.Text = "" Then
                    MsgBox("Select the interface", MsgBoxStyle.OkOnly, "CYDEVEX")
                    cboselinterface.Focus()
                    Exit Sub
                End If
                Dim strintfeature As String
                ' Converts the combo text into the spaced form used by the static MAC command, for
                ' example "FastEthernet0/1" into "FastEthernet 0/1".
                strintfeature = functo_retinterfacefeature(cboselinterface.Text)
                prompt = "(config)#"
                ' The VLAN in this command is fixed at 1 whatever the VLAN combos hold.
                query_rec = "mac-address-table static " & txtmacadd.Text & " vlan 1 interface " & strintfeature
                multicmdlevelcheck2()
                ' The answer pairs MAC and formatted interface, for example
                ' "000C.0C03.DA05#FastEthernet 0/1".
                strcontentstring = txtmacadd.Text & "#" & strintfeature
                checkfor_userans(strcontentstring)
            End If
            If txtmaxmacadd.Text <> "" Then
                If cboselinterface.Text = "" Then
                    MsgBox("Select the interface", MsgBoxStyle.OkOnly, "CYDEVEX")
                    cboselinterface.Focus()
                    Exit Sub
                End If
                ' Accepts whole numbers from 1 to 132 only. The box is cleared before the message
                ' so focus returns to an empty field.
                If condfor_maxmacadd(txtmaxmacadd.Text) = False Then
                    txtmaxmacadd.Text = ""
                    txtmaxmacadd.Focus()
                    MsgBox("Invalid maximum mac address", MsgBoxStyle.OkOnly, "CYDEVEX")
                    Exit Sub
                End If
                prompt = "(config)#"
                query_rec = "interface " & cboselinterface.Text
                multicmdlevelcheck2()
                prompt = "(config-if)#"
                query_rec = "switchport port-security maximum " & txtmaxmacadd.Text
                multicmdlevelcheck2()
                strcontentstring = cboselinterface.Text & "#" & txtmaxmacadd.Text
                checkfor_userans(strcontentstring)
            End If
        Else
            MsgBox("Select the proper device", MsgBoxStyle.OkOnly, "CYDEVEX")
        End If
        ' Reached only when no validation exited. If a later block exits, the commands and answers
        ' from earlier blocks have already been issued while the form stays open.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Grades one user answer against every answer row for the current lab and device. It clears
    ''' gblnlabsuccess first, so the flag is True afterwards only if this call completed the lab for
    ''' the first time. Each match marks the row and then checks whether every row for the device is
    ''' now answered.
    ''' </summary>
    Private Sub checkfor_userans(ByVal tmpuservalue As String)
        gblnlabsuccess = False
        Dim strsql As OleDbCommand
        Dim databasereader As OleDbDataReader
        strsql = New OleDbCommand("select * from LabGUI_CorAnswers where labind=? and devname=?", con)
        strsql.Parameters.AddWithValue("@labind", gintlabind)
        strsql.Parameters.AddWithValue("@devname", deviceused)
        databasereader = strsql.ExecuteReader
        Dim strdevvalue, strcorval As String
        Dim strintfeature, strintstatus As String
        Dim strsqlupdate As OleDbCommand
        Dim strcorvalue As String
        ' Columns are read by position (1 device name, 2 feature, 3 expected value, 5 another
        ' value), so reordering the table's columns changes what is compared.
        While databasereader.Read
            strdevvalue = databasereader.Item(1)
            strintfeature = databasereader.Item(2)
            strintstatus = databasereader.Item(3)
            strcorval = databasereader.Item(5)
            'one condition for each answer part-one question contain two answers hostname,if id then 2 times checking for the answer
            If strdevvalue = deviceused AndAlso UCase(tmpuservalue) = UCase(strintstatus) Then
                ' Marks every row for this lab and device whose corans equals the expected value
                ' just matched, so duplicate rows with the same value are marked together.
                strsqlupdate = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", con)
                strsqlupdate.Parameters.AddWithValue("@labind", gintlabind)
                strsqlupdate.Parameters.AddWithValue("@devname", deviceused)
                strsqlupdate.Parameters.AddWithValue("@corans", strintstatus)
                strsqlupdate.ExecuteNonQuery()
                ' Completion is rechecked after each match, so the pass is recorded the moment the
                ' last outstanding answer is marked.
                If checkfor_corans() = True Then
                    update_labanswerstable()
                End If
            End If
        End While
        databasereader.Close()
    End Sub
    ''' <summary>
    ''' Returns True when the number of answer rows for this lab and device equals the number
    ''' already marked as answered. For example, 3 rows with 3 marked gives True, and 3 rows with 2
    ''' marked gives False.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim strsql As OleDbCommand
        Dim rsself As OleDbDataReader
        Dim intallansvalue, intusrvalue As Integer
        strsql = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=? and devname=?", con)
        strsql.Parameters.AddWithValue("@labind", gintlabind)
        strsql.Parameters.AddWithValue("@devname", deviceused)
        rsself = strsql.ExecuteReader
        rsself.Read()
        intallansvalue = rsself.Item(0)
        rsself.Close()
        strsql = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=? and userans = yes and devname=?", con)
        strsql.Parameters.AddWithValue("@labind", gintlabind)
        strsql.Parameters.AddWithValue("@devname", deviceused)
        rsself = strsql.ExecuteReader
        rsself.Read()
        intusrvalue = rsself.Item(0)
        rsself.Close()
        If intallansvalue = intusrvalue Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
    ''' <summary>
    ''' Records the lab as passed for this device once. The current labsuccess value is read first,
    ''' and gblnlabsuccess is raised only when it was not yet set.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim strsql As OleDbCommand
        Dim strsqlreader As OleDbDataReader
        Dim rstlabanswers As Boolean
        strsql = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=? and devname=?", con)
        strsql.Parameters.AddWithValue("@labind", gintlabind)
        strsql.Parameters.AddWithValue("@devname", deviceused)
        strsqlreader = strsql.ExecuteReader
        ' With no row for this lab and device, rstlabanswers keeps its default False. The flag is
        ' then still raised, and the update matches no row.
        If strsqlreader.HasRows = True Then
            strsqlreader.Read()
            rstlabanswers = strsqlreader.Item(0)
        End If
        strsqlreader.Close()
        ' When labsuccess was already true, nothing is written and gblnlabsuccess stays False as
        ' set by checkfor_userans.
        If rstlabanswers = False Then
            gblnlabsuccess = True
            strsql = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=? and devname=?", con)
            strsql.Parameters.AddWithValue("@labind", gintlabind)
            strsql.Parameters.AddWithValue("@devname", deviceused)
            strsql.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Inserts a space between the interface type and its number. The number starts one character
    ''' before the first "/" or, failing that, the first "." and otherwise is the last character
    ''' alone.
    ''' </summary>
    Private Function functo_retinterfacefeature(ByVal strinttype As String) As String
        'converting into this format GigabitEthernet 1/1
        Dim strintfaddres1, strint1, strint2 As String
        Dim intslashpos, intmultiplyintv As Integer
        strintfaddres1 = strinttype
        intslashpos = InStr(strintfaddres1, "/")
        intmultiplyintv = InStr(strintfaddres1, ".")
        If intslashpos > 0 Then
            'find number 1/1
            strint2 = Mid(strintfaddres1, intslashpos - 1)
            strint1 = Strings.Left(strintfaddres1, Len(strintfaddres1) - Len(strint2))
        Else
            If intmultiplyintv > 0 Then
                'find number 1/1
                strint2 = Mid(strintfaddres1, intmultiplyintv - 1)
                strint1 = Strings.Left(strintfaddres1, Len(strintfaddres1) - Len(strint2))
            Else
                ' With neither separator, only the last character is treated as the number. For
                ' example, "Vlan1" becomes "Vlan 1".
                strint1 = Strings.Left(strintfaddres1, Len(strintfaddres1) - 1)
                strint2 = Strings.Right(strintfaddres1, 1)
            End If
        End If
        strint1 = strint1 & " " & strint2
        functo_retinterfacefeature = strint1
    End Function
    ''' <summary>
    ''' Accepts exactly three dot-separated groups of four hex digits in either case. For example,
    ''' "00ab.12CD.ef01" passes, "000C.0C03" fails on the group count, and "000C.0C3.DA05" fails on
    ''' the second group's length.
    ''' </summary>
    Private Function condfor_macaddr(ByVal cmndvalue As String) As Boolean
        '000C.0C03.DA05 -> syntax of mac address
        Dim strtmp() As String
        strtmp = Split(cmndvalue, ".")
        Dim intlenval As Integer
        Dim vblntmp As Boolean
        Dim cnt As Integer
        condfor_macaddr = False
        ' UBound of 2 means exactly three groups. Any other count leaves the result False without
        ' looking at the groups.
        If UBound(strtmp) = 2 Then
            condfor_macaddr = True
            For cnt = 0 To UBound(strtmp)
                intlenval = Len(strtmp(cnt))
                If intlenval = 4 Then
                    ' Each bracket in the Like pattern matches one hex character, so a
                    ' four-character group passes only if all four are hex digits.
                    vblntmp = strtmp(cnt) Like "[0-9A-Fa-f][0-9A-Fa-f][0-9A-Fa-f][0-9A-Fa-f]"
                    If vblntmp = False Then
                        condfor_macaddr = False
                        Exit For
                    End If
                Else
                    condfor_macaddr = False
                    Exit For
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Returns True for a digits-only string whose value is 1 to 132. For example, "132" passes,
    ''' "0" and "133" fail on range, and "12a" fails the digit test.
    ''' </summary>
    Private Function condfor_maxmacadd(ByVal cmndvalue As String) As Boolean
        condfor_maxmacadd = False
        If condtocheck_numeric(cmndvalue) = True Then
            ' The string is converted to a number for these comparisons, and this is reached only
            ' after the digit-only test has passed.
            If cmndvalue >= 1 And cmndvalue <= 132 Then
                condfor_maxmacadd = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Walks the string one character at a time, keeping True only while every character is an
    ''' ASCII digit 0-9. An empty string never enters the loop and returns False.
    ''' </summary>
    Private Function condtocheck_numeric(ByVal cmdval As String) As Boolean
        condtocheck_numeric = False
        Dim asciicode As Integer
        Dim strtmpholder, tmpvarholder As String
        tmpvarholder = cmdval
        For i As Integer = 1 To Len(cmdval)
            strtmpholder = Strings.Left(tmpvarholder, 1)
            asciicode = Asc(strtmpholder)
            If asciicode >= 48 And asciicode <= 57 Then 'only the digit works here
                condtocheck_numeric = True
            Else
                condtocheck_numeric = False
                Exit For
            End If
            ' Drops the first character so the next pass inspects the following one. The loop
            ' count equals the original length, so the whole string is visited.
            tmpvarholder = Strings.Right(tmpvarholder, Len(tmpvarholder) - 1)
        Next
    End Function
    ''' <summary>
    ''' A hostname passes only if every character is an ASCII letter or digit and the length is 40
    ''' or less. For example, "Switch1" passes, while "Switch-1" fails at the hyphen and a
    ''' 41-character name fails on length.
    ''' </summary>
    Private Function condfor_hostname(ByVal cmdval As String) As Boolean
        Dim strcntrlstring As Integer
        Dim asciicod As Integer
        Dim strcmndval, strtmpvar As String
        Dim blnvalidchars, strchkdigcondn As Boolean
        strcntrlstring = Len(cmdval)
        strtmpvar = cmdval
        For i As Integer = 1 To Len(cmdval)
            strcmndval = Strings.Left(strtmpvar, 1)
            asciicod = Asc(strcmndval)
            If (asciicod >= 48 And asciicod <= 57) Or (asciicod >= 65 And asciicod <= 90) Or _
            (asciicod >= 97 And asciicod <= 122) Then  'if asc code values then condition true
                blnvalidchars = True
            Else
                blnvalidchars = False
                Exit For
            End If
            strtmpvar = Strings.Right(strtmpvar, Len(strtmpvar) - 1)
        Next
        strchkdigcondn = False
        ' Because blnvalidchars starts False and is set only inside the loop, an empty name
        ' returns False as well.
        If strcntrlstring <= 40 And blnvalidchars = True Then
            strchkdigcondn = True
        End If
        Return strchkdigcondn
    End Function
    ''' <summary>
    ''' Clears the shared blnisfrunning flag when the form is closed with the UserClosing reason.
    ''' Other close reasons leave it unchanged.
    ''' </summary>
    Private Sub frmswitchfundamentals_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub
    ''' <summary>
    ''' Order matters: strvlanrange must exist before butadd_Click writes to it, and the VLAN combos
    ''' are cleared before fill_vlandetails adds to them. The interface combos are cleared inside
    ''' fill_interface_details.
    ''' </summary>
    Private Sub frmswitchfundamentals_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Creates the single empty slot that butadd_Click fills and butok_Click's replay loop
        ' relies on.
        ReDim strvlanrange(0)
        cboswportvlan.Items.Clear()
        cboswportvlanrange.Items.Clear()
        fill_vlandetails()
        fill_interface_details()
        fetch_switchdetails()
    End Sub
    ''' <summary>
    ''' Loads interface names for the current device into the selector and both range combos. The
    ''' rows are matched by the ref column against the index from functoret_devindex, in the table
    ''' named by riptbl.
    ''' </summary>
    Private Sub fill_interface_details()
        'LSW1 interface details
        Dim strsql As OleDbCommand
        Dim databasereaderr As OleDbDataReader
        Dim intrtr_index As Integer
        Dim tmpdevicename As String
        intrtr_index = functoret_devindex()
        cboselinterface.Items.Clear()
        cbointrange1.Items.Clear()
        cbointrange2.Items.Clear()
        strsql = New OleDbCommand("select int_name from " & riptbl & " where ref=?", con)
        strsql.Parameters.AddWithValue("@ref", intrtr_index)
        databasereaderr = strsql.ExecuteReader
        While databasereaderr.Read
            cboselinterface.Items.Add(databasereaderr.Item(0))
            cbointrange1.Items.Add(databasereaderr.Item(0))
            cbointrange2.Items.Add(databasereaderr.Item(0))
        End While
        ' "vlan 1" is added after the table rows and only to the single-interface selector, so it
        ' cannot be picked as a range endpoint.
        cboselinterface.Items.Add("vlan 1")
        databasereaderr.Close()
    End Sub
    ''' <summary>
    ''' Reads four settings from the table named by rvblestble, where each setting is a row and each
    ''' device is a column. For each one, the value in the column whose name equals deviceused,
    ''' ignoring case, is taken from the first row returned.
    ''' </summary>
    Private Sub fetch_switchdetails()
        Dim strtable As New DataTable
        Dim drow As DataRow
        Dim dcolumn As DataColumn
        Dim strvalhstname, strvalgetway, strvalsubmask, strvaldefgate As String
        strvalhstname = ""
        strvalgetway = ""
        strvalsubmask = ""
        strvaldefgate = ""
        'getting stored values
        Dim dad As New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        dad.Fill(strtable)
        'to display the table content coloumn wise
        For Each drow In strtable.Rows
            For Each dcolumn In strtable.Columns
                ' Column names are compared case-insensitively, so a device "sw1" matches a column
                ' "SW1".
                If StrComp(dcolumn.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    strvalhstname = drow.Item(dcolumn)
                    Exit For
                End If
            Next
            ' Only the first row of the result is examined, even if several rows carry the same
            ' Config_Variable.
            Exit For
        Next
        ' Only the hostname is put on the form; the other three values are read into locals.
        txthostname.Text = strvalhstname
        ' Clearing the rows lets the same DataTable, with its columns already defined, be refilled
        ' by the next query.
        strtable.Rows.Clear()
        dad = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = " & _
                                           "'FastEthernet1_ip_address' ", con)
        dad.Fill(strtable)
        'to display the table content coloumn wise
        For Each drow In strtable.Rows
            For Each dcolumn In strtable.Columns
                If StrComp(dcolumn.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    strvalgetway = drow.Item(dcolumn)
                    Exit For
                End If
            Next
            Exit For
        Next
        strtable.Rows.Clear()
        dad = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = " & _
                                           "'FastEthernet1_dec_mask' ", con)
        dad.Fill(strtable)
        'to display the table content coloumn wise
        For Each drow In strtable.Rows
            For Each dcolumn In strtable.Columns
                If StrComp(dcolumn.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    strvalsubmask = drow.Item(dcolumn)
                    Exit For
                End If
            Next
            Exit For
        Next
        strtable.Rows.Clear()
        dad = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = " & _
                                           "'default_gateway' ", con)
        dad.Fill(strtable)
        'to display the table content coloumn wise
        For Each drow In strtable.Rows
            For Each dcolumn In strtable.Columns
                If StrComp(dcolumn.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    strvaldefgate = drow.Item(dcolumn)
                    Exit For
                End If
            Next
            Exit For
        Next
        strtable.Rows.Clear()
    End Sub
    Private Sub dispipmask(ByVal ipmaskadd As String)
        Dim strsubdefgate() As String
        If ipmaskadd <> "Unassigned" Then
            strsubdefgate = Split(ipmaskadd, ".")
            If UBound(strsubdefgate) > 0 Then
                txtsubnetmask1.Text = strsubdefgate(0)
                txtsubnetmask2.Text = strsubdefgate(1)
                txtsubnetmask3.Text = strsubdefgate(2)
                txtsubnetmask4.Text = strsubdefgate(3)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same split as dispipmask, targeting the default gateway boxes.
    ''' </summary>
    Private Sub dispdefgateadd(ByVal defgate As String)
        Dim strsubdefgate() As String
        If defgate <> "Unassigned" Then
            strsubdefgate = Split(defgate, ".")
            If UBound(strsubdefgate) > 0 Then
                txtdefgate1.Text = strsubdefgate(0)
                txtdefgate2.Text = strsubdefgate(1)
                txtdefgate3.Text = strsubdefgate(2)
                txtdefgate4.Text = strsubdefgate(3)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same split for the IP boxes. Any value other than "Unassigned" also selects "vlan 1" as the
    ''' interface.
    ''' </summary>
    Private Sub display_switchipaddress(ByVal ip_add As String)
        Dim strsubnetmaskadd() As String
        If ip_add <> "Unassigned" Then
            strsubnetmaskadd = Split(ip_add, ".")
            If UBound(strsubnetmaskadd) > 0 Then
                txtipadd1.Text = strsubnetmaskadd(0)
                txtipadd2.Text = strsubnetmaskadd(1)
                txtipadd3.Text = strsubnetmaskadd(2)
                txtipadd4.Text = strsubnetmaskadd(3)
            End If
            cboselinterface.Text = "vlan 1"
        End If
    End Sub
    ''' <summary>
    ''' Adds the first column of every vlan_info row for the current device to both VLAN combos.
    ''' Load clears these combos beforehand, so reloading does not duplicate entries.
    ''' </summary>
    Private Sub fill_vlandetails()
        Dim tmpdevicename As String
        Dim intrtr_index As Integer
        Dim strsql As OleDbCommand
        Dim databasereadr As OleDbDataReader
        intrtr_index = functoret_devindex()
        strsql = New OleDbCommand("select * from vlan_info where ref_dev=?", con)
        strsql.Parameters.AddWithValue("@ref_dev", intrtr_index)
        databasereadr = strsql.ExecuteReader
        While databasereadr.Read
            cboswportvlan.Items.Add(databasereadr.Item(0))
            cboswportvlanrange.Items.Add(databasereadr.Item(0))
        End While
        databasereadr.Close()
    End Sub
    ''' <summary>
    ''' Returns the first column of the first device row whose dev_name equals deviceused. If no row
    ''' matches, the Integer default 0 is returned.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim strsqln As OleDbCommand
        Dim strdbreaderr As OleDbDataReader
        Dim rtr_index As Integer
        strsqln = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        strsqln.Parameters.AddWithValue("@dev_name", deviceused)
        strdbreaderr = strsqln.ExecuteReader
        If strdbreaderr.HasRows Then
            strdbreaderr.Read()
            rtr_index = strdbreaderr.Item(0)
        End If
        strdbreaderr.Close()
        Return rtr_index
    End Function
    ''' <summary>
    ''' Swallowing every keypress stops typing in this combo, so its text can only come from the
    ''' list items.
    ''' </summary>
    Private Sub cboduplextype_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboduplextype.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Warns when a duplex is chosen before an interface, because the duplex command in butok_Click
    ''' needs a selected interface.
    ''' </summary>
    Private Sub cboduplextype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboduplextype.SelectedIndexChanged
        If cboduplextype.Text <> "" Then
            If cboselinterface.Text = "" Then
                MsgBox("Select the interface port to which assign the duplex type")
                cboselinterface.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Typing is blocked so the VLAN can only be picked from the loaded list.
    ''' </summary>
    Private Sub cboswportvlan_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboswportvlan.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' The VLAN choice is useful only with a selected interface, so the user is sent back to the
    ''' interface selector.
    ''' </summary>
    Private Sub cboswportvlan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboswportvlan.SelectedIndexChanged
        If cboswportvlan.Text <> "" Then
            If cboselinterface.Text = "" Then
                MsgBox("Select the interface port to which assign the vlan number")
                cboselinterface.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Typing is blocked in both range endpoints, so butadd_Click only sees names loaded from the
    ''' interface table.
    ''' </summary>
    Private Sub cbointrange1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbointrange1.KeyPress
        e.Handled = True
    End Sub
    Private Sub cbointrange2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbointrange2.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' The interface selector is list-only as well, which keeps its text in a form
    ''' functo_retinterfacefeature can slice.
    ''' </summary>
    Private Sub cboselinterface_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboselinterface.KeyPress
        e.Handled = True
    End Sub
    Private Sub cbospeed_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbospeed.KeyPress
        e.Handled = True
    End Sub
    Private Sub cboswportencap_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboswportencap.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Same interface-first reminder for encapsulation, reusing the VLAN wording.
    ''' </summary>
    Private Sub cboswportencap_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboswportencap.SelectedIndexChanged
        If cboswportencap.Text <> "" Then
            If cboselinterface.Text = "" Then
                MsgBox("Select the interface port to which assign the vlan number")
                cboselinterface.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same interface-first reminder for speed.
    ''' </summary>
    Private Sub cbospeed_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbospeed.SelectedIndexChanged
        If cbospeed.Text <> "" Then
            If cboselinterface.Text = "" Then
                MsgBox("Select the interface port to which assign the vlan number")
                cboselinterface.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Closes without issuing any command. Ranges already added with butadd_Click were graded when
    ''' they were added.
    ''' </summary>
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Adds one interface range to the list when both endpoints are chosen and dev_used_ind is 2.
    ''' When a VLAN is also chosen, it stores the range command for replay on OK and grades it
    ''' immediately.
    ''' </summary>
    Private Sub butadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butadd.Click
        If dev_used_ind = 2 Then
            If cbointrange1.Text <> "" And cbointrange2.Text <> "" Then
                Dim strintfeature As String
                Dim strinttmp() As String
                Dim strtmp2 As String
                strintfeature = functo_retinterfacefeature(cbointrange1.Text)
                strtmp2 = cbointrange2.Text
                ' Only the part after the first "/" of the end interface is kept. For example,
                ' "FastEthernet0/5" yields "5", giving the text "FastEthernet 0/1 - 5".
                strinttmp = Split(strtmp2, "/")
                strtmp2 = strinttmp(1)
                ' The range line is listed even without a VLAN, but only ranges with a VLAN are
                ' stored and later replayed.
                lstvlanintrange.Items.Add(strintfeature & " - " & strtmp2)
                If cboswportvlanrange.Text <> "" Then
                    lstvlanintrange.Items.Add(cboswportvlanrange.Text)
                    ' Writes into the current empty last slot and then grows the array, keeping
                    ' one empty slot at the end for the next call.
                    strvlanrange(UBound(strvlanrange)) = "interface range " & strintfeature & " - " & strtmp2 & "#" & cboswportvlanrange.Text
                    ReDim Preserve strvlanrange(UBound(strvlanrange) + 1)
                    'for checking for the correct answer the string
                    Dim straccannstring As String
                    ' The graded string omits the "interface range " prefix, for example
                    ' "FastEthernet 0/1 - 5#10".
                    straccannstring = strintfeature & " - " & strtmp2 & "#" & cboswportvlanrange.Text
                    checkfor_userans(straccannstring)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Default gateway octets use the same arrow, digit-only and three-digit advance rules as the
    ''' IP boxes.
    ''' </summary>
    Private Sub txtdefgate1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdefgate2.Focus()
        End If
    End Sub
    Private Sub txtdefgate1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate1.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' A valid three-digit first gateway octet moves on to the second. A value above 255 is
    ''' rejected and cleared.
    ''' </summary>
    Private Sub txtdefgate1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdefgate1.TextChanged
        If Len(txtdefgate1.Text) >= 3 Then
            If Val(txtdefgate1.Text) >= 0 And Val(txtdefgate1.Text) <= 255 Then
                txtdefgate2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtdefgate1.Text = ""
                txtdefgate1.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtdefgate2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdefgate3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdefgate1.Focus()
        End If
    End Sub
    Private Sub txtdefgate2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate2.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    Private Sub txtdefgate3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdefgate4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdefgate2.Focus()
        End If
    End Sub
    Private Sub txtdefgate3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate3.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Right from the last gateway octet moves into the duplex combo, the next field in the form's
    ''' order.
    ''' </summary>
    Private Sub txtdefgate4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtdefgate3.Focus()
        ElseIf e.KeyCode = Keys.Right Then
            cboduplextype.Focus()
        End If
    End Sub
    Private Sub txtdefgate4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate4.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' A valid three-digit last gateway octet also moves focus to the duplex combo.
    ''' </summary>
    Private Sub txtdefgate4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdefgate4.TextChanged
        If Len(txtdefgate4.Text) >= 3 Then
            If Val(txtdefgate4.Text) >= 0 And Val(txtdefgate4.Text) <= 255 Then
                cboduplextype.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtdefgate4.Text = ""
                txtdefgate4.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' The second and third gateway octets follow the same advance rule, each handing focus to the
    ''' next box.
    ''' </summary>
    Private Sub txtdefgate2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdefgate2.TextChanged
        If Len(txtdefgate2.Text) >= 3 Then
            If Val(txtdefgate2.Text) >= 0 And Val(txtdefgate2.Text) <= 255 Then
                txtdefgate3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtdefgate2.Text = ""
                txtdefgate2.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtdefgate3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdefgate3.TextChanged
        If Len(txtdefgate3.Text) >= 3 Then
            If Val(txtdefgate3.Text) >= 0 And Val(txtdefgate3.Text) <= 255 Then
                txtdefgate4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtdefgate3.Text = ""
                txtdefgate3.Focus()
                Exit Sub
            End If
        End If
    End Sub
End Class
