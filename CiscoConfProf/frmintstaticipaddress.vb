' Lets the user enter a static IPv4 address and subnet mask for one device interface, as four
' octet text boxes each, prefilled from the database. On load, functoret_devindex finds the
' device's key, and fetch_ipaddress reads the stored ip and mask for that key and interface and
' splits them into the boxes. Per-box handlers accept digits only, range-check an octet once it
' reaches three characters, and move focus with the arrow keys; entering the first mask box fills
' a classful default mask. butnext_Click validates the pair, builds the "ip address" command in
' query_rec, records the address in strmanageip and marks matching lab answers through
' checkfor_useranswers, checkfor_corans and update_labanswerstable, then disposes this form and
' opens the next. Every query runs on the shared connection con and is keyed by the globals
' deviceused, interface_type or gintlabind.
Imports System.Data.OleDb

Public Class frmintstaticipaddress
    ''' <summary>
    ''' Only a close with reason UserClosing clears blnisfrunning; any other close reason leaves the
    ''' flag as it was.
    ''' </summary>
    Private Sub frmintstaticipaddress_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub

    Private Sub frmintstaticipaddress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The interface name appears twice, so a value of Serial0/0 gives the title "Serial0/0
        ' Wizard - Serial0/0".
        Me.Text = interfacetype_wizard & " " & "Wizard - " & interfacetype_wizard
        fetch_ipaddress()
    End Sub
    ''' <summary>
    ''' Reads the first row stored for this interface on this device and shows it; the stored value
    ''' "UA" leaves the matching boxes empty. With no row both strings stay "", which is not "UA",
    ''' so they reach dispipadd and dispipmask, where Split gives a single empty element and nothing
    ''' is shown.
    ''' </summary>
    Private Sub fetch_ipaddress()
        Dim pcipadd As String = ""
        Dim pcmaskadd As String = ""
        Dim n As Integer
        ' The ref column is matched against the device key, so the device lookup must run before
        ' the address query.
        n = functoret_devindex()
        Dim cmd As OleDbCommand
        Dim myreader As OleDbDataReader
        ' Only the table name is concatenated; the values are bound to the ? placeholders, and
        ' OleDb binds them by position, so the AddWithValue order must match the order of the
        ' placeholders.
        cmd = New OleDbCommand("select ip,mask from " & riptbl & " where int_name=? and ref=?", con)
        cmd.Parameters.AddWithValue("@int_name", interface_type)
        cmd.Parameters.AddWithValue("@ref", n)
        myreader = cmd.ExecuteReader
        If myreader.HasRows Then
            myreader.Read()
            pcipadd = myreader.Item(0)
            pcmaskadd = myreader.Item(1)
        End If
        myreader.Close()
        If pcipadd <> "UA" Then
            dispipadd(pcipadd)
        End If
        If pcmaskadd <> "UA" Then
            dispipmask(pcmaskadd)
        End If

    End Sub
    ''' <summary>
    ''' Returns the first column of the first rdevtble row whose dev_name equals deviceused, or 0
    ''' when no row matches, because n starts at 0.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim cmd As OleDbCommand, myreader As OleDbDataReader, n As Integer
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", deviceused)
        myreader = cmd.ExecuteReader

        If myreader.HasRows Then
            myreader.Read()
            n = myreader.Item(0)
        End If
        myreader.Close()
        Return n
    End Function

    Private Sub dispipadd(ByVal pcipadd As String)
        Dim arrstring() As String
        arrstring = Split(pcipadd, ".")
        If UBound(arrstring) > 0 Then
            txtipadd1.Text = arrstring(0)
            txtipadd2.Text = arrstring(1)
            txtipadd3.Text = arrstring(2)
            txtipadd4.Text = arrstring(3)
        End If
    End Sub

    Private Sub dispipmask(ByVal pcmaskadd As String)
        Dim arrstring() As String
        arrstring = Split(pcmaskadd, ".")
        If UBound(arrstring) > 0 Then
            txtsubnetmask1.Text = arrstring(0)
            txtsubnetmask2.Text = arrstring(1)
            txtsubnetmask3.Text = arrstring(2)
            txtsubnetmask4.Text = arrstring(3)
        End If
    End Sub

    ''' <summary>
    ''' When all four address boxes are empty, pcipadd stays "" and the whole validation block is
    ''' skipped, so the wizard moves on without producing any command.
    ''' </summary>
    Private Sub butnext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butnext.Click
        Dim pcipadd As String, pcmaskadd As String, chkflag As Boolean, intchk As Integer
        pcipadd = "" : pcmaskadd = ""
        ' The address is built when any box is filled, so a partial entry such as "10..2.3" is
        ' still passed to CheckValidate.
        If txtipadd1.Text <> "" Or txtipadd2.Text <> "" Or txtipadd3.Text <> "" Or txtipadd4.Text <> "" Then
            pcipadd = txtipadd1.Text & "." & txtipadd2.Text & "." & txtipadd3.Text & "." & txtipadd4.Text
        End If
        If pcipadd <> "" Then
            If CheckValidate(pcipadd) = False Then
                MsgBox("Invalid ip address")
                Exit Sub
            End If
            ' An address that check_iprepeat reports for this device and interface clears the
            ' address boxes and keeps the form open for another try.
            If check_iprepeat(pcipadd, deviceused, interface_type) = True Then
                MsgBox("This address is already assigned.Please choose another Address", 0, "CYDEVEX")
                txtipadd1.Text = ""
                txtipadd2.Text = ""
                txtipadd3.Text = ""
                txtipadd4.Text = ""
                txtipadd1.Focus()
                Exit Sub
            End If
            ' If every mask box is empty, pcmaskadd stays "" and that empty string is what
            ' CheckValidate receives.
            If txtsubnetmask1.Text <> "" Or txtsubnetmask2.Text <> "" Or txtsubnetmask3.Text <> "" Or txtsubnetmask4.Text <> "" Then
                pcmaskadd = txtsubnetmask1.Text & "." & txtsubnetmask2.Text & "." & txtsubnetmask3.Text & "." & txtsubnetmask4.Text
            End If
            If CheckValidate(pcmaskadd) = False Then
                MsgBox("Invalid mask address", 0, "CYDEVEX")
                Exit Sub
            End If
            ' A dot in the interface name marks a subinterface, e.g. "FastEthernet0/0.1" selects
            ' "(config-subif)#" and "Serial0/0" selects "(config-if)#". Both prompt and query_rec
            ' are assigned before multicmdlevelcheck2 is called.
            intchk = InStr(interfacetype_wizard, ".")
            If intchk > 0 Then
                prompt = "(config-subif)#"
            Else
                prompt = "(config-if)#"
            End If
            query_rec = "ip address" & " " & pcipadd & " " & pcmaskadd
            multicmdlevelcheck2()
            strcmddeldet = strcmddeldet & vbCrLf & "IP address : Static" & vbCrLf & Space(5) & "IP Address :" & pcipadd & vbCrLf & Space(5) & "Subnet mask :" & pcmaskadd
            Dim m As Integer
            ''To check the device has already been configured ip address on a interface
            If UBound(strmanageip) > 0 Then
                ' The last slot of strmanageip is kept empty as a spare, so the search stops one
                ' short of UBound and a new address goes into that spare before the array grows.
                ' With two addresses at 0 and 1 and UBound 2, a new one lands at index 2 and
                ' UBound becomes 3; with UBound 0 the search is skipped and the address goes into
                ' index 0.
                For m = 0 To UBound(strmanageip) - 1
                    If strmanageip(m) = pcipadd Then
                        chkflag = True
                        Exit For
                    End If
                Next
            End If
            If chkflag = False Then

                strmanageip(UBound(strmanageip)) = pcipadd
                ReDim Preserve strmanageip(UBound(strmanageip) + 1)
            End If

            ' checkfor_useranswers reads the text boxes again, so it has to run before Me.Dispose
            ' below.
            checkfor_useranswers()
        End If
        ' The default-route form opens whether or not an address was entered; only the early Exit
        ' Sub paths keep this form open.
        Me.Dispose()
        Dim frmdefroutes As New frmdefaultroute
        frmdefroutes.Show()
    End Sub
    Private Sub checkfor_useranswers()
        Dim strarr As String = "", deviceipadd As String = "", devicemask As String = ""
        Dim devicename As String, intname As String, ipadd As String, mask As String, corans As String, firstcmd As String
        Dim cmd As OleDbCommand, myreader As OleDbDataReader, cmd1 As OleDbCommand
        gblnlabsuccess = False
        cmd = New OleDbCommand("select * from LabGUI_CorAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("@labind", gintlabind)
        cmd.Parameters.AddWithValue("@devname", deviceused)
        myreader = cmd.ExecuteReader
        While (myreader.Read())
            devicename = myreader.Item(1)
            intname = myreader.Item(2)
            ipadd = myreader.Item(3)
            firstcmd = myreader.Item(5)
            If devicename = deviceused Then
                If firstcmd = "staticipadd" Then
                    If txtipadd1.Text <> "" Or txtipadd2.Text <> "" Or txtipadd3.Text <> "" Or txtipadd4.Text <> "" Then
                        deviceipadd = txtipadd1.Text & "." & txtipadd2.Text & "." & txtipadd3.Text & "." & txtipadd4.Text
                    End If
                    If txtsubnetmask1.Text <> "" Or txtsubnetmask2.Text <> "" Or txtsubnetmask3.Text <> "" Or txtsubnetmask4.Text <> "" Then
                        devicemask = txtsubnetmask1.Text & "." & txtsubnetmask2.Text & "." & txtsubnetmask3.Text & "." & txtsubnetmask4.Text
                    End If
                    strarr = interfacetype_wizard & "#" & deviceipadd & "#" & devicemask
                End If
                ' UCase on both sides makes interface names such as serial0/0 and Serial0/0
                ' compare equal.
                If UCase(strarr) = UCase(ipadd) Then
                    ' The corans filter uses the column-3 value just matched, so only rows
                    ' carrying that expected answer are flagged.
                    cmd1 = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", con)
                    cmd1.Parameters.AddWithValue("@labind", gintlabind)
                    cmd1.Parameters.AddWithValue("@devname", deviceused)
                    cmd1.Parameters.AddWithValue("@corans", ipadd)
                    cmd1.ExecuteNonQuery()
                    ' Each match is followed by a full recount, so the lab is completed on the
                    ' submission that marks the last outstanding row.
                    If checkfor_corans() = True Then
                        update_labanswerstable()
                    End If
                End If
            End If
        End While
        myreader.Close()
    End Sub
    ''' <summary>
    ''' Sets gblnlabsuccess and writes labsuccess only while the stored flag is still false, so
    ''' completing the same lab again raises no second success. With no row, blnlabsucceschk stays
    ''' False and the update still runs and the global is still set.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim cmd As OleDbCommand, cmd1 As OleDbCommand, myreader As OleDbDataReader, blnlabsucceschk As Boolean
        cmd = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("@labind", gintlabind)
        cmd.Parameters.AddWithValue("@devname", deviceused)
        myreader = cmd.ExecuteReader
        If myreader.HasRows Then
            myreader.Read()
            blnlabsucceschk = myreader.Item(0)
        End If
        myreader.Close()
        If blnlabsucceschk = False Then
            gblnlabsuccess = True
            cmd1 = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=? and devname=?", con)
            cmd1.Parameters.AddWithValue("@labind", gintlabind)
            cmd1.Parameters.AddWithValue("@devname", deviceused)
            cmd1.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the number of answer rows for this lab and device equals the number
    ''' already marked by the user, e.g. 3 rows with 2 marked gives False. With no rows both counts
    ''' are 0 and the result is True.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim cmd As OleDbCommand, myreader As OleDbDataReader, noofcorans As Integer, noofuserans As Integer
        cmd = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("@labind", gintlabind)
        cmd.Parameters.AddWithValue("@devname", deviceused)
        myreader = cmd.ExecuteReader
        ' A count(*) query returns exactly one row, so Read is called without checking HasRows.
        myreader.Read()
        noofcorans = myreader.Item(0)
        myreader.Close()
        cmd = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=? and userans = yes and devname=?", con)
        cmd.Parameters.AddWithValue("@labind", gintlabind)
        cmd.Parameters.AddWithValue("@devname", deviceused)
        myreader = cmd.ExecuteReader
        myreader.Read()
        noofuserans = myreader.Item(0)
        myreader.Close()
        If noofcorans = noofuserans Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
    ''' <summary>
    ''' Close goes through the FormClosing handler above.
    ''' </summary>
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The Right arrow moves to the next octet box; the chain runs across all eight boxes, from the
    ''' address boxes into the mask boxes.
    ''' </summary>
    Private Sub txtipadd1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd1.KeyDown
        Select Case e.KeyCode()
            Case Keys.Right
                txtipadd2.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Control characters pass so Backspace still works, while dots and letters are dropped, so
    ''' each box holds only digits.
    ''' </summary>
    Private Sub txtipadd1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' A box is checked only once it reaches three characters: "192" moves focus to the next box,
    ''' while "300" shows a message and clears the box. Clearing re-raises TextChanged with length
    ''' 0, which does nothing. Shorter values such as "10" do not advance, so the user moves on with
    ''' the arrows or the mouse.
    ''' </summary>
    Private Sub txtipadd1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd1.TextChanged
        If Len(txtipadd1.Text) >= 3 Then
            If Val(txtipadd1.Text) >= 0 And Val(txtipadd1.Text) <= 255 Then
                txtipadd2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", 0, "CYDEVEX")
                txtipadd1.Text = ""
                txtipadd1.Focus()
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Middle boxes handle both arrows; the first box has only Right.
    ''' </summary>
    Private Sub txtipadd2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd2.KeyDown
        Select Case e.KeyCode()
            Case Keys.Right
                txtipadd3.Focus()
            Case Keys.Left
                txtipadd1.Focus()
        End Select
    End Sub

    Private Sub txtipadd2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same three-character check as the first box, handing focus to the third address box.
    ''' </summary>
    Private Sub txtipadd2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd2.TextChanged
        If Len(txtipadd2.Text) >= 3 Then
            If Val(txtipadd2.Text) >= 0 And Val(txtipadd2.Text) <= 255 Then
                txtipadd3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", 0, "CYDEVEX")
                txtipadd2.Text = ""
                txtipadd2.Focus()
                Exit Sub
            End If
        End If

    End Sub


    Private Sub txtipadd3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd3.KeyDown
        Select Case e.KeyCode()
            Case Keys.Right
                txtipadd4.Focus()
            Case Keys.Left
                txtipadd2.Focus()
        End Select
    End Sub

    Private Sub txtipadd3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Right from the last address box lands on the first mask box, which triggers its GotFocus
    ''' check and default mask.
    ''' </summary>
    Private Sub txtipadd4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd4.KeyDown
        Select Case e.KeyCode()
            Case Keys.Left
                txtipadd3.Focus()
            Case Keys.Right
                txtsubnetmask1.Focus()
        End Select
    End Sub

    Private Sub txtipadd4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A valid three-digit last octet sends focus to the first mask box and so also triggers its
    ''' default mask.
    ''' </summary>
    Private Sub txtipadd4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd4.TextChanged
        If Len(txtipadd4.Text) >= 3 Then
            If Val(txtipadd4.Text) >= 0 And Val(txtipadd4.Text) <= 255 Then
                txtsubnetmask1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", 0, "CYDEVEX")
                txtipadd4.Text = ""
                txtipadd4.Focus()
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sends focus back to the first empty address box with a message, so the mask cannot be
    ''' reached until all four octets are filled.
    ''' </summary>
    Private Sub txtsubnetmask1_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask1.GotFocus
        'alert message
        If txtipadd1.Text = "" Then
            txtipadd1.Focus()
            MsgBox("invalid ip address,please check", 0, "CYDEVEX")
            Exit Sub
        ElseIf txtipadd2.Text = "" Then
            txtipadd2.Focus()
            MsgBox("invalid ip address,please check", 0, "CYDEVEX")
            Exit Sub
        ElseIf txtipadd3.Text = "" Then
            txtipadd3.Focus()
            MsgBox("invalid ip address,please check", 0, "CYDEVEX")
            Exit Sub
        ElseIf txtipadd4.Text = "" Then
            txtipadd4.Focus()
            MsgBox("invalid ip address,please check", 0, "CYDEVEX")
            Exit Sub
        End If
        ''Automatic focus the subnetmask default value 255.0.0.0 for the classA ipaddress
        If txtipadd4.Text <> "" And txtsubnetmask1.Text = "" And txtsubnetmask2.Text = "" And txtsubnetmask3.Text = "" And txtsubnetmask4.Text = "" Then

            Dim str As String = txtipadd1.Text, arrstring() As String
            arrstring = Split(str, ".")
            If arrstring(0) >= 0 And arrstring(0) <= 127 Then
                txtsubnetmask1.Text = 255
                txtsubnetmask2.Text = 0
                txtsubnetmask3.Text = 0
                txtsubnetmask4.Text = 0
            ElseIf arrstring(0) >= 128 And arrstring(0) <= 191 Then
                txtsubnetmask1.Text = 255
                txtsubnetmask2.Text = 255
                txtsubnetmask3.Text = 0
                txtsubnetmask4.Text = 0
            ElseIf arrstring(0) >= 192 And arrstring(0) <= 223 Then
                txtsubnetmask1.Text = 255
                txtsubnetmask2.Text = 255
                txtsubnetmask3.Text = 255
                txtsubnetmask4.Text = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' The first mask box has no Left case; Left arrow there does not return to the address boxes.
    ''' </summary>
    Private Sub txtsubnetmask1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask1.KeyDown
        Select Case e.KeyCode()
            Case Keys.Right
                txtsubnetmask2.Focus()
        End Select
    End Sub

    Private Sub txtsubnetmask1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Mask octets get the same 0–255 check as address octets; the mask as a whole is judged later
    ''' by CheckValidate in butnext_Click.
    ''' </summary>
    Private Sub txtsubnetmask1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask1.TextChanged
        If Len(txtsubnetmask1.Text) >= 3 Then
            If Val(txtsubnetmask1.Text) >= 0 And Val(txtsubnetmask1.Text) <= 255 Then
                txtsubnetmask2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", 0, "CYDEVEX")
                txtsubnetmask1.Text = ""
                txtsubnetmask1.Focus()
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Arrow navigation between the middle mask boxes.
    ''' </summary>
    Private Sub txtsubnetmask2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask2.KeyDown
        Select Case e.KeyCode()
            Case Keys.Right
                txtsubnetmask3.Focus()
            Case Keys.Left
                txtsubnetmask1.Focus()
        End Select
    End Sub

    Private Sub txtsubnetmask2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtsubnetmask2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask2.TextChanged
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

    ''' <summary>
    ''' Arrow navigation between the middle mask boxes.
    ''' </summary>
    Private Sub txtsubnetmask3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask3.KeyDown
        Select Case e.KeyCode()
            Case Keys.Right
                txtsubnetmask4.Focus()
            Case Keys.Left
                txtsubnetmask2.Focus()
        End Select
    End Sub
    Private Sub txtsubnetmask3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtsubnetmask3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask3.TextChanged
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
    ''' The last mask box has only Left, since Right has no further box.
    ''' </summary>
    Private Sub txtsubnetmask4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask4.KeyDown
        Select Case e.KeyCode()
            Case Keys.Left
                txtsubnetmask3.Focus()
        End Select
    End Sub
    Private Sub txtsubnetmask4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A valid three-digit last mask octet moves focus to butnext, ending the entry chain.
    ''' </summary>
    Private Sub txtsubnetmask4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask4.TextChanged
        If Len(txtsubnetmask4.Text) >= 3 Then
            If Val(txtsubnetmask4.Text) >= 0 And Val(txtsubnetmask4.Text) <= 255 Then
                butnext.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtsubnetmask4.Text = ""
                txtsubnetmask4.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns False and warns if any address box is empty; the mask boxes are not checked.
    ''' </summary>
    Private Function validateipmaskdefgateway() As Boolean
        validateipmaskdefgateway = True
        If txtipadd1.Text = "" Or txtipadd2.Text = "" Or txtipadd3.Text = "" Or txtipadd4.Text = "" Then
            MsgBox("Please enter the valid ip address")
            validateipmaskdefgateway = False
        End If
    End Function

    ''' <summary>
    ''' Same three-character check as the other address boxes, moving focus to the fourth box.
    ''' </summary>
    Private Sub txtipadd3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd3.TextChanged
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
    ''' Going back opens the encapsulation form; nothing typed here is saved or kept.
    ''' </summary>
    Private Sub butback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butback.Click
        Me.Dispose()
        Dim frmencap As New frmencapsulation
        frmencap.Show()
    End Sub

    ''' <summary>
    ''' Every typed character is discarded, so the combo box never takes text from the keyboard.
    ''' </summary>
    Private Sub cboipunnumbered_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboipunnumbered.KeyPress
        e.Handled = True
    End Sub

End Class
