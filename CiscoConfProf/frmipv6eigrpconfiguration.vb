' Collects IPv6 EIGRP settings on a form and sends each filled-in field to the router as a command
' by setting the shared `prompt` and `query_rec` values and then calling `multicmdlevelcheck2`.
' After each command, a key built from the entered values is compared, ignoring case, with the
' expected-answer rows for the current lab and device. Matching rows are flagged in
' LabGUI_CorAnswers, and once every row for that device is flagged, Lab_GUIAnswers is marked
' successful. On load, the interface list is filled from rows that belong to the device's index.
' All queries run on the shared connection `con`, which must already be open.
Imports System.Data.OleDb
Public Class frmipv6eigrpconfiguration

    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only a close started by the user clears `blnisfrunning`; any other close reason leaves it
    ''' unchanged.
    ''' </summary>
    Private Sub frmipv6eigrpconfiguration_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub

    ''' <summary>
    ''' Sends commands in a fixed order: global unicast routing, then the interface and its
    ''' commands, then the router process, router-id and router no shutdown. A failed validation
    ''' exits before `Me.Close`, so the form stays open, but any commands already sent stay sent.
    ''' </summary>
    Private Sub butok_Click(sender As Object, e As EventArgs) Handles butok.Click
        ''This sub procedure is used to save the ipv6 eigrp configurations to the router
        Dim tmpuserval As String
        ' Each command needs `prompt` set to the mode it expects and `query_rec` set to the
        ' command text before `multicmdlevelcheck2` is called.
        If (chkipv6unicastrouting.Checked = True) Then
            prompt = "(config)#"
            query_rec = "ipv6 unicast-routing"
            Call multicmdlevelcheck2()
            tmpuserval = "ipv6 unicast-routing"
            checkfor_userans(tmpuserval)
        End If
        ' Every interface-level step depends on an interface being chosen; the router section
        ' below runs whether or not one is.
        If (cbointerface.Text <> "") Then
            prompt = "(config)#"
            query_rec = "interface " & cbointerface.Text
            Call multicmdlevelcheck2()
            If (chkenableipv6interface.Checked = True) Then
                prompt = "(config-if)#"
                query_rec = "ipv6 enable"
                Call multicmdlevelcheck2()
                ' Interface answer keys take the form interface#command, for example "Fa0/0#ipv6
                ' enable".
                tmpuserval = cbointerface.Text & "#" & "ipv6 enable"
                checkfor_userans(tmpuserval)
            End If
            If (txtasnumber.Text <> "") Then
                ' `Val` reads the leading numeric part of the text, so "65535" passes and "70000"
                ' is rejected, which clears the box, focuses it and stops the save.
                If (Val(txtasnumber.Text) >= 0 And Val(txtasnumber.Text) <= 65535) Then
                Else
                    MsgBox("Invalid AS number (value must be between 0-65535)", , "CYDEVEX")
                    txtasnumber.Text = ""
                    txtasnumber.Focus()
                    Exit Sub
                End If
                ' The interface command is sent again so that `ipv6 eigrp` is issued at the
                ' (config-if)# prompt whether or not the ipv6 enable step ran.
                prompt = "(config)#"
                query_rec = "interface " & cbointerface.Text
                Call multicmdlevelcheck2()
                prompt = "(config-if)#"
                query_rec = "ipv6 eigrp " & txtasnumber.Text
                Call multicmdlevelcheck2()
                ' This key holds only the AS number after the interface, for example "Fa0/0#100",
                ' without the command text.
                tmpuserval = cbointerface.Text & "#" & txtasnumber.Text
                checkfor_userans(tmpuserval)
            End If
            If (chknoshutdown.Checked = True) Then
                prompt = "(config-if)#"
                query_rec = "no shutdown"
                Call multicmdlevelcheck2()
                tmpuserval = cbointerface.Text & "#" & "no shutdown"
                checkfor_userans(tmpuserval)
            End If
        End If
        ' The router AS number is checked against the same 0-65535 range as the interface AS
        ' number.
        If (txtrouterasnumber.Text <> "") Then
            If (Val(txtrouterasnumber.Text) >= 0 And Val(txtrouterasnumber.Text) <= 65535) Then
            Else
                MsgBox("Invalid AS number (value must be between 0-65535)", , "CYDEVEX")
                txtrouterasnumber.Text = ""
                txtrouterasnumber.Focus()
                Exit Sub
            End If
            prompt = "(config)#"
            query_rec = "ipv6 router eigrp " & txtrouterasnumber.Text
            Call multicmdlevelcheck2()
            ' All router-level keys share the "router#" prefix, for example "router#10", so the
            ' expected rows must be stored in that exact form.
            tmpuserval = "router#" & txtrouterasnumber.Text
            checkfor_userans(tmpuserval)
            ' The router-id is sent only when a router AS number is given, and router no shutdown
            ' only when a router-id is also given.
            If (txtrouterid.Text <> "") Then
                If (CheckValidate(txtrouterid.Text) = False) Then
                    MsgBox("Invalid router id")
                    txtrouterid.Text = ""
                    txtrouterid.Focus()
                    Exit Sub
                End If
                prompt = "(config-router)#"
                query_rec = "router-id " & txtrouterid.Text
                Call multicmdlevelcheck2()
                tmpuserval = "router#" & txtrouterid.Text
                checkfor_userans(tmpuserval)
                If (chkrouternoshutdown.Checked = True) Then
                    prompt = "(config-router)#"
                    query_rec = "no shutdown"
                    Call multicmdlevelcheck2()
                    tmpuserval = "router#" & "no shutdown"
                    checkfor_userans(tmpuserval)
                End If
            End If
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Clears `gblnlabsuccess`, then reads every expected row for the lab and device, taking the
    ''' device name from column 1 and the expected value from column 3. A matching row sets
    ''' `userans` true on every row with the same expected value and then checks whether the device
    ''' is complete.
    ''' </summary>
    Private Sub checkfor_userans(ByVal tmpuservalue As String)
        Dim cmdcheckcmdano As OleDbCommand
        Dim drcheckcmdano As OleDbDataReader
        Dim cmdupdate As OleDbCommand
        Dim tmpdevname As String = Nothing
        Dim tmpcomamp As String = Nothing
        Dim tmpvalue As String = Nothing
        Dim tmpcmd As String = Nothing
        gblnlabsuccess = False
        cmdcheckcmdano = New OleDbCommand("select * from LabGUI_CorAnswers where labind=? and devname=?", con)
        cmdcheckcmdano.Parameters.AddWithValue("@labind", gintlabind)
        cmdcheckcmdano.Parameters.AddWithValue("@devname", If(deviceused, ""))
        drcheckcmdano = cmdcheckcmdano.ExecuteReader()
        Do While drcheckcmdano.Read()
            tmpdevname = drcheckcmdano(1)
            tmpcomamp = drcheckcmdano(2)
            tmpvalue = drcheckcmdano(3)
            tmpcmd = drcheckcmdano(5)
            If (tmpdevname = deviceused) Then
                ' Comparison ignores case, so "fa0/0#IPV6 ENABLE" matches "Fa0/0#ipv6 enable".
                If (UCase(tmpuservalue) = UCase(tmpvalue)) Then
                    cmdupdate = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", con)
                    cmdupdate.Parameters.AddWithValue("@labind", gintlabind)
                    cmdupdate.Parameters.AddWithValue("@devname", If(deviceused, ""))
                    cmdupdate.Parameters.AddWithValue("@corans", If(tmpvalue, ""))
                    cmdupdate.ExecuteNonQuery()
                    ' Completion is checked after each match, so lab success can be recorded
                    ' partway through the loop.
                    If (checkfor_corans() = True) Then
                        Call update_labanswerstable()
                    End If
                End If
            End If
        Loop
        drcheckcmdano.Close()
    End Sub
    ''' <summary>
    ''' Returns true when the number of rows for this lab and device equals the number whose
    ''' `userans` is yes. With zero rows both counts are 0 and the result is true, but it is only
    ''' called after a row has matched.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim cmdcorans As OleDbCommand
        Dim drcorans As OleDbDataReader
        Dim corans_count As Integer
        Dim user_corans_count As Integer
        cmdcorans = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=? and devname=?", con)
        cmdcorans.Parameters.AddWithValue("@labind", gintlabind)
        cmdcorans.Parameters.AddWithValue("@devname", If(deviceused, ""))
        drcorans = cmdcorans.ExecuteReader()
        drcorans.Read()
        corans_count = drcorans(0)
        drcorans.Close()
        cmdcorans = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=? and userans = yes and devname=?", con)
        cmdcorans.Parameters.AddWithValue("@labind", gintlabind)
        cmdcorans.Parameters.AddWithValue("@devname", If(deviceused, ""))
        drcorans = cmdcorans.ExecuteReader()
        drcorans.Read()
        user_corans_count = drcorans(0)
        drcorans.Close()
        If (corans_count = user_corans_count) Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
    ''' <summary>
    ''' When no row exists, `islabalreadysuccess` stays False, so `gblnlabsuccess` is set and the
    ''' update runs against no rows. When the lab is already marked successful, `gblnlabsuccess`
    ''' keeps the False set at the start of `checkfor_userans`, so it is true only on the first
    ''' success.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim cmdupdate As OleDbCommand
        Dim islabalreadysuccess As Boolean
        Dim drlabsuccess As OleDbDataReader
        cmdupdate = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=? and devname=?", con)
        cmdupdate.Parameters.AddWithValue("@labind", gintlabind)
        cmdupdate.Parameters.AddWithValue("@devname", If(deviceused, ""))
        drlabsuccess = cmdupdate.ExecuteReader()
        If (drlabsuccess.HasRows) Then
            drlabsuccess.Read()
            islabalreadysuccess = drlabsuccess(0)
        End If
        drlabsuccess.Close()
        If (Not islabalreadysuccess) Then
            gblnlabsuccess = True
            cmdupdate = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=? and devname=?", con)
            cmdupdate.Parameters.AddWithValue("@labind", gintlabind)
            cmdupdate.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cmdupdate.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Lets through only digits and control keys such as Backspace; setting `Handled` drops any
    ''' other keystroke.
    ''' </summary>
    Private Sub txtasnumber_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtasnumber.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtrouterasnumber_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtrouterasnumber.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub frmipv6eigrpconfiguration_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        fetch_interface()
    End Sub
    ''' <summary>
    ''' Looks up the device index, reads interface names from the table named by `riptbl` whose
    ''' `ref` equals that index, and passes each name through `functocheck_waninterfaces` before
    ''' adding it to the list.
    ''' </summary>
    Private Sub fetch_interface()
        Dim cmdint As OleDbCommand
        Dim drint As OleDbDataReader
        Dim tmpintname As String
        Dim tmpindex As Integer
        tmpintname = ""
        tmpindex = functoret_devindex()

        ' The index is joined into the SQL text instead of being passed as a parameter; it is an
        ' Integer, so only digits appear there.
        cmdint = New OleDbCommand("select int_name from " & riptbl & " where ref=" & tmpindex, con)
        drint = cmdint.ExecuteReader()
        Do While drint.Read()
            tmpintname = drint(0)
            tmpintname = functocheck_waninterfaces(tmpintname)
            cbointerface.Items.Add(tmpintname)
        Loop
        drint.Close()

    End Sub
    ''' <summary>
    ''' Returns column 0 of the first row whose `dev_name` matches `deviceused`, or 0 when no row
    ''' matches, because that is an Integer's default value.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim cmddev As OleDbCommand
        Dim drdev As OleDbDataReader
        Dim tmpindex As Integer
        cmddev = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmddev.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        drdev = cmddev.ExecuteReader()
        If (drdev.HasRows = True) Then
            drdev.Read()
            tmpindex = drdev(0)
        End If
        drdev.Close()
        Return tmpindex
    End Function


End Class
