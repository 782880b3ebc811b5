' Gathers spanning-tree settings for the selected switch, turns each filled field into a switch
' command, and scores it against the stored correct answers for the current lab. The shared
' globals prompt and query_rec are set just before each multicmdlevelcheck2 call. After each
' command is sent, checkfor_userans marks a matching answer row, checkfor_corans tests whether
' every row for the device is now marked, and update_labanswerstable records lab success. On load,
' the interface combo box is filled from the rows of the device looked up by deviceused.
Imports System.Data.OleDb
Public Class frmstpconfiguration
    Private Sub frmstpconfiguration_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only the UserClosing reason clears blnisfrunning; any other close reason leaves the flag
        ' as it was.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub
    Private Sub butok_Click(sender As System.Object, e As System.EventArgs) Handles butok.Click
        ' The else branch states that STP settings are allowed only for switches, so a value of 2
        ' is the switch case; any other device gets a message and the form closes unchanged.
        If dev_used_ind = 2 Then
            ' The flag is cleared once per click, so it ends True only if update_labanswerstable
            ' records a first success during this click.
            gblnlabsuccess = False
            Dim Tmpuservalue As String
            ' Fields are handled top to bottom. An invalid value exits the sub with the form still
            ' open, but commands for fields above it have already been sent and scored.
            If chkrootswitch.Checked = True Then
                prompt = "(config)#"
                query_rec = "spanning-tree vlan 1 root"
                Call multicmdlevelcheck2()
                ' Answer keys use the form name#value, and checkfor_userans compares them without
                ' regard to case against the stored answer column.
                Tmpuservalue = "vlan1#root"
                Call checkfor_userans(Tmpuservalue)
            End If
            If txtportpriority.Text <> "" Then
                ' The port priority must be numeric and within 0 to 255. An interface is required
                ' only when a port priority is given.
                If condfor_portpriority(txtportpriority.Text) = False Then
                    MsgBox("Invalid port priority (value must be between 0 - 255)", vbOKOnly, "CYDEVEX")
                    txtportpriority.Text = ""
                    txtportpriority.Focus()
                    Exit Sub
                Else
                    If cbointport.Text = "" Then
                        MsgBox("Select interface port")
                        cbointport.Focus()
                        Exit Sub
                    Else

                        ' The interface command must come first so the port-priority command is
                        ' issued at the (config-if)# prompt. For example, Fa0/1 and 128 give the
                        ' key Fa0/1#128.
                        prompt = "(config)#"
                        query_rec = "interface " + cbointport.Text
                        Call multicmdlevelcheck2()

                        prompt = "(config-if)#"
                        query_rec = "spanning-tree port-priority " + txtportpriority.Text
                        Call multicmdlevelcheck2()
                        Tmpuservalue = cbointport.Text + "#" + txtportpriority.Text
                        Call checkfor_userans(Tmpuservalue)
                    End If
                End If
            End If
            If txtswitchpriority.Text <> "" Then
                ' An invalid value is cleared and focused instead of sent, so the user can retype
                ' it without reopening the form.
                If condfor_switchpriority(txtswitchpriority.Text) = False Then
                    MsgBox("Invalid switchpriority", vbOKOnly, "CYDEVEX")
                    txtswitchpriority.Text = ""
                    txtswitchpriority.Focus()
                    Exit Sub
                Else
                    prompt = "(config)#"
                    query_rec = "spanning-tree vlan 1 priority " + txtswitchpriority.Text
                    Call multicmdlevelcheck2()
                    Tmpuservalue = "switchpriority#" + txtswitchpriority.Text
                    Call checkfor_userans(Tmpuservalue)
                End If
            End If
            If txthellotime.Text <> "" Then
                ' Val turns the digit-only text into a number. Hello time is accepted from 1 to
                ' 10, forward time from 10 to 200, and max age from 6 to 200, with both ends
                ' included.
                If Val(txthellotime.Text) >= 1 And Val(txthellotime.Text) <= 10 Then
                Else
                    MsgBox("Invalid hello time (value must be between 1 - 10)", vbOKOnly, "CYDEVEX")
                    txthellotime.Text = ""
                    txthellotime.Focus()
                    Exit Sub
                End If
                prompt = "(config)#"
                query_rec = "spanning-tree vlan 1 hello-time " + txthellotime.Text
                Call multicmdlevelcheck2()
                Tmpuservalue = "hellotime#" + txthellotime.Text
                Call checkfor_userans(Tmpuservalue)
            End If
            If txtforwardtime.Text <> "" Then
                If Val(txtforwardtime.Text) >= 10 And Val(txtforwardtime.Text) <= 200 Then
                Else
                    MsgBox("Invalid forward time (value must be between 10 - 200)", vbOKOnly, "CYDEVEX")
                    txtforwardtime.Text = ""
                    txtforwardtime.Focus()
                    Exit Sub
                End If
                prompt = "(config)#"
                query_rec = "spanning-tree vlan 1 forward-time " + txtforwardtime.Text
                Call multicmdlevelcheck2()
                Tmpuservalue = "forwardtime#" + txtforwardtime.Text
                Call checkfor_userans(Tmpuservalue)
            End If
            If txtmaxage.Text <> "" Then
                If Val(txtmaxage.Text) >= 6 And Val(txtmaxage.Text) <= 200 Then
                Else
                    MsgBox("Invalid Max-Age (value must be between 6 - 200)", vbOKOnly, "CYDEVEX")
                    txtmaxage.Text = ""
                    txtmaxage.Focus()
                    Exit Sub
                End If
                prompt = "(config)#"
                query_rec = "spanning-tree vlan 1 max-age " + txtmaxage.Text
                Call multicmdlevelcheck2()
                Tmpuservalue = "maxage#" + txtmaxage.Text
                Call checkfor_userans(Tmpuservalue)
            End If
        Else
            MsgBox("STP configuration allowed for switches , please select proper device", vbOKOnly, "CYDEVEX")
        End If
        ' The form closes after all filled fields are sent, and also after the non-switch message.
        ' It does not close on a validation exit.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Marks every stored answer row for this lab and device whose answer text equals the given
    ''' key. After each mark, the whole device is rechecked for completion.
    ''' </summary>
    Private Sub checkfor_userans(ByVal tmpuservalue As String)

        ' gblnlabsuccess is cleared once per OK click in butok_Click. Only update_labanswerstable
        ' sets it to True.
        Dim cmd2, cmd4 As OleDbCommand
        Dim MyReader2 As OleDbDataReader
        Dim devtext, dev_name, commndvalue, cmndans As String

        ' Columns are read by position: item 3 holds the expected answer that is matched. Items 1,
        ' 2 and 5 are read into locals.
        cmd2 = New OleDbCommand("select * from LabGUI_CorAnswers where labind=? and devname=?", con)
        cmd2.Parameters.AddWithValue("?", gintlabind)
        cmd2.Parameters.AddWithValue("?", deviceused)
        MyReader2 = cmd2.ExecuteReader

        While MyReader2.Read
            dev_name = MyReader2.Item(1)
            commndvalue = MyReader2.Item(2)
            cmndans = MyReader2.Item(3)
            devtext = MyReader2.Item(5)

            If dev_name = deviceused Then
                ' For example, the key vlan1#root matches a stored VLAN1#ROOT, and that row gets
                ' userans set to true.
                If UCase(tmpuservalue) = UCase(cmndans) Then
                    cmd4 = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", con)
                    cmd4.Parameters.AddWithValue("?", gintlabind)
                    cmd4.Parameters.AddWithValue("?", deviceused)
                    cmd4.Parameters.AddWithValue("?", cmndans)
                    cmd4.ExecuteNonQuery()
                    ' The completion check runs after every match. Once every row is marked,
                    ' update_labanswerstable is reached for each further match, but it writes only
                    ' while labsuccess is still false.
                    If checkfor_corans() = True Then
                        Call update_labanswerstable()
                    End If
                End If
            End If
        End While
        MyReader2.Close()
    End Sub
    ''' <summary>
    ''' Returns True when the count of all answer rows for the lab and device equals the count with
    ''' userans set. For example, 3 rows with 3 marked gives True, and 3 with 2 marked gives False.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim cmd2 As OleDbCommand
        Dim MyReader2 As OleDbDataReader
        Dim corans_cnt, userans_yes_cnt As Integer

        cmd2 = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=? and devname=?", con)
        cmd2.Parameters.AddWithValue("?", gintlabind)
        cmd2.Parameters.AddWithValue("?", deviceused)
        MyReader2 = cmd2.ExecuteReader
        MyReader2.Read()
        corans_cnt = MyReader2.Item(0)
        MyReader2.Close()

        cmd2 = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=? and userans = yes and devname=?", con)
        cmd2.Parameters.AddWithValue("?", gintlabind)
        cmd2.Parameters.AddWithValue("?", deviceused)
        MyReader2 = cmd2.ExecuteReader
        MyReader2.Read()
        userans_yes_cnt = MyReader2.Item(0)
        MyReader2.Close()

        ' The caller runs this only after marking a row, so the total is at least one when it is
        ' reached.
        If corans_cnt = userans_yes_cnt Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
    ''' <summary>
    ''' Reads the stored labsuccess for the lab and device, and sets it along with gblnlabsuccess
    ''' only when it is not already set.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim cmd As OleDbCommand
        Dim MyReader As OleDbDataReader
        Dim labsuccess As Boolean
        cmd = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("?", gintlabind)
        cmd.Parameters.AddWithValue("?", deviceused)
        MyReader = cmd.ExecuteReader
        ' With no row, labsuccess keeps its default of False. The flag is still raised, and the
        ' update matches no row.
        If MyReader.HasRows Then
            MyReader.Read()
            labsuccess = MyReader.Item(0)
        End If
        MyReader.Close()
        ' A lab already marked successful leaves gblnlabsuccess False, so only the first
        ' completion is reported.
        If labsuccess = False Then
            gblnlabsuccess = True
            cmd = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=? and devname=?", con)
            cmd.Parameters.AddWithValue("?", gintlabind)
            cmd.Parameters.AddWithValue("?", deviceused)
            cmd.ExecuteNonQuery()
        End If
    End Sub

    Private Sub txtportpriority_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtportpriority.KeyPress
        ' Only digits and control keys such as backspace reach the box; every other key is
        ' swallowed.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtswitchpriority_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtswitchpriority.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Accepts a bridge priority of 0 or any multiple of 4096 up to 61440. The string is converted
    ''' implicitly for the range and first equality tests.
    ''' </summary>
    Private Function condfor_switchpriority(ByVal cmndvalue As String) As Boolean
        condfor_switchpriority = False
        Dim i As Integer
        Dim tmp As Object
        Dim nummul As Object = 4096I
        If cmndvalue >= 0 And cmndvalue <= 61440 Then
            ' Both 0 and 4096 are accepted directly, because the loop starts at the second
            ' multiple.
            If cmndvalue = 0 Or cmndvalue = 4096 Then
                '                 0                                 00000000 00000000
                '                4096                               00010000 00000000
                condfor_switchpriority = True
            ElseIf cmndvalue > 4096 Then
                ' The loop tries 4096 times 2 through 15, that is 8192 to 61440. For example,
                ' 12288 matches at i = 3, while 5000 passes the range test but matches no multiple
                ' and returns False.
                For i = 2 To 15
                    tmp = nummul * i
                    ' The product is made a string, so the comparison that follows is textual and
                    ' the entered text must spell the multiple exactly.
                    tmp = CStr(tmp)
                    If cmndvalue = tmp Then
                        condfor_switchpriority = True
                        Exit For
                    End If
                Next i
            End If
        End If
    End Function

    Private Function condfor_portpriority(ByVal cmndvalue As String) As Boolean
        condfor_portpriority = False
        ' IsNumeric is checked first, and AndAlso skips the numeric comparisons for text that
        ' cannot convert.
        If IsNumeric(cmndvalue) AndAlso (cmndvalue >= 0 And cmndvalue <= 255) Then
            condfor_portpriority = True
        End If
    End Function
    Private Sub txthellotime_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txthellotime.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtforwardtime_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtforwardtime.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtmaxage_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtmaxage.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub butcancel_Click(sender As System.Object, e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmstpconfiguration_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The interface list must be filled before the user can pick a port for the port-priority
        ' command.
        Call fill_interface_details()
    End Sub
    ''' <summary>
    ''' Lists every interface name whose ref equals the device index. The table name comes from
    ''' riptbl, and the index is appended as text.
    ''' </summary>
    Private Sub fill_interface_details()
        Dim cmd As OleDbCommand
        Dim devindex As Integer = functoret_devindex()
        cbointport.Items.Clear()

        cmd = New OleDbCommand("select int_name from " + riptbl + " where ref=" + CStr(devindex), con)
        Dim MyReader As OleDbDataReader = cmd.ExecuteReader
        While MyReader.Read
            cbointport.Items.Add(MyReader.Item(0))
        End While
        MyReader.Close()
    End Sub
    ''' <summary>
    ''' Returns the first column of the first row matching the device name. With no match, the
    ''' function keeps its default of 0, so fill_interface_details then queries ref=0.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim cmd2 As OleDbCommand
        Dim MyReader2 As OleDbDataReader
        cmd2 = New OleDbCommand("SELECT * from " + rdevtble + " where dev_name = ? ", con)
        cmd2.Parameters.AddWithValue("?", deviceused)
        MyReader2 = cmd2.ExecuteReader
        If MyReader2.HasRows Then
            MyReader2.Read()
            functoret_devindex = MyReader2.Item(0)
        End If
        MyReader2.Close()
    End Function
End Class
