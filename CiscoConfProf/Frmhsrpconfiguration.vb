' Builds router commands for hot-standby groups from a form, checks them against the stored
' expected answers for the current lab and device, and records progress in the database. The OK
' handler turns the chosen interface into an "interface" command, then adds one "standby" command
' for each filled field: virtual IP, priority, preempt and delay. Each command is placed in the
' shared query_rec, with prompt set to the mode, before multicmdlevelcheck2 is called.
' checkforuserans marks matching answers, checkfor_corans tests whether all are marked, and
' update_labanswerstable then sets the lab's success flag. The combo box is filled on load from
' the device and interface tables through the shared connection con.
Imports System.Data.OleDb
Public Class Frmhsrpconfiguration

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        If cbointerfacetype.Text = "" Then
            MsgBox("Select the interface type for which you want to assign the ip address ", MsgBoxStyle.OkOnly, "CYDEVEX")
            cbointerfacetype.Focus()
            Exit Sub
        End If

        Dim strWord As String
        Dim [structure] As Integer
        Dim w_num, struc1, numstrg, strdevice As String
        Dim userval As String
        Dim useranswer As String
        Dim slotnum As Integer
        Dim tmpval() As String
        userval = cbointerfacetype.Text
        ' The interface command is issued in global config mode, and prompt switches to interface
        ' mode at 46 before any standby command goes out.
        prompt = "(config)#"
        ' A dot marks a subinterface, for example "Serial0.1" becomes "interface Serial0.1
        ' point-to-point".
        [structure] = InStr(userval, ".")
        If [structure] > 0 Then
            query_rec = "interface " & userval & " point-to-point"
        Else
            tmpval = Split(userval, "/")
            slotnum = UBound(tmpval)
            If slotnum > 0 Then
                ' "WAN SLOT" names are rewritten; for example "WAN SLOT 1/S0" splits into "WAN
                ' SLOT 1" and "S0", giving struc1 "1", w_num "S" and strWord "0", so userval
                ' becomes "S1/0". The rewritten userval is also the prefix of every answer string
                ' built below. This assumes the part after the slash has at least one character.
                If InStr(UCase(userval), "WAN SLOT") > 0 Then
                    numstrg = tmpval(0)

                    struc1 = Microsoft.VisualBasic.Right(numstrg, 1)
                    strdevice = tmpval(1)

                    w_num = Microsoft.VisualBasic.Left(strdevice, Microsoft.VisualBasic.Len(strdevice) - 1)
                    strWord = Microsoft.VisualBasic.Right(strdevice, 1)
                    userval = w_num & struc1 & "/" & strWord
                    query_rec = "interface " & userval
                Else
                    query_rec = "interface " & userval
                End If
            Else
                query_rec = "interface " & userval
            End If
        End If
        ' Sends the interface command before any field is validated, so it goes out even if a
        ' later check exits the sub.
        multicmdlevelcheck2()
        prompt = "(config-if)#"
        ' Each optional block below needs a group number and repeats its checks. A block that
        ' fails exits the sub, leaving commands from earlier blocks already sent and recorded, and
        ' leaving the form open.
        If txtvirtualipadd.Text <> "" Then
            If txtgroupnumber.Text = "" Then
                MsgBox("Enter the group number", MsgBoxStyle.OkOnly, "HSRP")
                txtgroupnumber.Focus()
                Exit Sub
            End If
            If txtgroupnumber.Text <> "" Then

                If condtocheck_numeric(txtgroupnumber.Text) = False Then
                    MsgBox("Enter valid group number", MsgBoxStyle.OkOnly, "HSRP Configuration")
                    txtgroupnumber.Text = ""
                    txtgroupnumber.Focus()
                    Exit Sub
                End If

                ' The text is compared with numbers, so VB converts it to a number; it already
                ' passed the digits-only check, so the conversion succeeds.
                If txtgroupnumber.Text >= 0 And txtgroupnumber.Text <= 255 Then
                Else
                    MsgBox("The group number must be between 0-255", MsgBoxStyle.OkOnly, "HSRP Configuration")
                    txtgroupnumber.Text = ""
                    txtgroupnumber.Focus()
                    Exit Sub
                End If
            End If
            If CheckValidate(txtvirtualipadd.Text) = False Then
                MsgBox("Enter valid virtual ip address", MsgBoxStyle.OkOnly, "HSRP Configuration")
                txtvirtualipadd.Text = ""
                txtvirtualipadd.Focus()
                Exit Sub
            End If

            query_rec = "standby " & txtgroupnumber.Text & " ip " & txtvirtualipadd.Text

            multicmdlevelcheck2()

            useranswer = userval & "#" & txtgroupnumber.Text & "#" & txtvirtualipadd.Text
            checkforuserans(useranswer)

        End If
        If txtpriority.Text <> "" Then
            If txtgroupnumber.Text = "" Then
                MsgBox("Enter the group number", MsgBoxStyle.OkOnly, "HSRP")
                txtgroupnumber.Focus()
                Exit Sub
            End If


            If condtocheck_numeric(txtgroupnumber.Text) = False Then
                MsgBox("Enter valid group number", MsgBoxStyle.OkOnly, "HSRP Configuration")
                txtgroupnumber.Text = ""
                txtgroupnumber.Focus()
                Exit Sub
            End If
            If check_group_number(txtgroupnumber.Text) = False Then
                MsgBox("The group number must be between 0-255", MsgBoxStyle.OkOnly, "HSRP Configuration")
                txtgroupnumber.Text = ""
                txtgroupnumber.Focus()
                Exit Sub
            End If
            If condtocheck_numeric(txtpriority.Text) = False Then
                MsgBox("Enter valid priority value", MsgBoxStyle.OkOnly, "HSRP Configuration")
                txtpriority.Text = ""
                txtpriority.Focus()
                Exit Sub
            End If
            If check_priority_number(txtpriority.Text) = False Then
                MsgBox("The priority value must be between 1-255", MsgBoxStyle.OkOnly, "HSRP Configuration")
                txtpriority.Text = ""
                txtpriority.Focus()
                Exit Sub
            End If
            query_rec = "standby " & txtgroupnumber.Text & " priority " & txtpriority.Text

            multicmdlevelcheck2()

            useranswer = userval & "#" & txtgroupnumber.Text & "#" & txtpriority.Text
            checkforuserans(useranswer)

        End If
        If chkpreempt.Checked = True Then
            If txtgroupnumber.Text = "" Then
                MsgBox("Enter the group number", MsgBoxStyle.OkOnly, "HSRP")
                txtgroupnumber.Focus()
                Exit Sub
            End If

            If condtocheck_numeric(txtgroupnumber.Text) = False Then
                MsgBox("Enter valid group number", MsgBoxStyle.OkOnly, "HSRP Configuration")
                txtgroupnumber.Text = ""
                txtgroupnumber.Focus()
                Exit Sub
            End If
            If check_group_number(txtgroupnumber.Text) = False Then
                MsgBox("The group number must be between 0-255", MsgBoxStyle.OkOnly, "HSRP Configuration")
                txtgroupnumber.Text = ""
                txtgroupnumber.Focus()
                Exit Sub
            End If
            query_rec = "standby " & txtgroupnumber.Text & " preempt"

            multicmdlevelcheck2()


            ' Preempt has no value, so the literal "preempt" fills the third part of the answer
            ' string.
            useranswer = userval & "#" & txtgroupnumber.Text & "#preempt"
            checkforuserans(useranswer)
        End If
        If txtdelay.Text <> "" Then
            If txtgroupnumber.Text = "" Then
                MsgBox("Enter the group number", MsgBoxStyle.OkOnly, "HSRP")
                txtgroupnumber.Focus()
                Exit Sub
            End If


            If condtocheck_numeric(txtgroupnumber.Text) = False Then
                MsgBox("Enter valid group number", MsgBoxStyle.OkOnly, "HSRP Configuration")
                txtgroupnumber.Text = ""
                txtgroupnumber.Focus()
                Exit Sub
            End If
            If check_group_number(txtgroupnumber.Text) = False Then
                MsgBox("The group number must be between 0-255", MsgBoxStyle.OkOnly, "HSRP Configuration")
                txtgroupnumber.Text = ""
                txtgroupnumber.Focus()
                Exit Sub
            End If
            If condtocheck_numeric(txtdelay.Text) = False Then
                MsgBox("Enter valid delay number", MsgBoxStyle.OkOnly, "HSRP Configuration")
                txtdelay.Text = ""
                txtdelay.Focus()
                Exit Sub
            End If
            If check_delay(txtdelay.Text) = False Then
                MsgBox("The delay number must be between 0-3600", MsgBoxStyle.OkOnly, "HSRP Configuration")
                txtdelay.Text = ""
                txtdelay.Focus()
                Exit Sub
            End If
            query_rec = "standby " & txtgroupnumber.Text & " delay " & txtdelay.Text

            multicmdlevelcheck2()

            useranswer = userval & "#" & txtgroupnumber.Text & "#" & txtdelay.Text
            checkforuserans(useranswer)

        End If

        ' Clears the shared running flag before closing, the same flag the FormClosing handler
        ' clears.
        blnisfrunning = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' Accepts 0 to 3600 inclusive; the string converts to a number for the comparison, so callers
    ''' first run condtocheck_numeric.
    ''' </summary>
    Private Function check_delay(ByVal cmndvalue As String) As Boolean
        check_delay = False

        If cmndvalue >= 0 And cmndvalue <= 3600 Then
            check_delay = True
        End If
        Return check_delay
    End Function
    ''' <summary>
    ''' Accepts 0 to 255 inclusive, the same range checked inline for the virtual IP block.
    ''' </summary>
    Private Function check_group_number(ByVal cmndvalue As String) As Boolean
        check_group_number = False

        If cmndvalue >= 0 And cmndvalue <= 255 Then
            check_group_number = True
        End If
        Return check_group_number
    End Function
    ''' <summary>
    ''' Priority must be 1 to 255, so "0" passes the digit check but fails here.
    ''' </summary>
    Private Function check_priority_number(ByVal cmndvalue As String) As Boolean
        check_priority_number = False

        If cmndvalue >= 1 And cmndvalue <= 255 Then
            check_priority_number = True
        End If
        Return check_priority_number
    End Function
    ''' <summary>
    ''' Scans the correct answers stored for the current lab and device, and marks as answered each
    ''' row whose answer column (ordinal 3) equals tmpuservalue, ignoring case. After each match it
    ''' recounts the rows and, once all are answered, updates the lab-level result. gblnlabsuccess
    ''' is reset first, so it ends True only if this call sets it through update_labanswerstable.
    ''' </summary>
    Private Sub checkforuserans(ByVal tmpuservalue As String)

        gblnlabsuccess = False
        Dim sqlstring, rdevname, rqsttbl, rcorcmnds, eleuserstr As String
        Dim cmcorcmnds As OleDbCommand
        Dim lblrs As OleDbDataReader
        Dim updatestring As String
        Dim updatecmd As OleDbCommand

        sqlstring = "select * from LabGUI_CorAnswers where labind=? and devname=?"


        cmcorcmnds = New OleDbCommand(sqlstring, con)
        cmcorcmnds.Parameters.AddWithValue("?", gintlabind)
        cmcorcmnds.Parameters.AddWithValue("?", deviceused)

        lblrs = cmcorcmnds.ExecuteReader


        Do While lblrs.Read
            ' Columns are read by position, so a change to the table's column order changes what
            ' is compared.
            rdevname = lblrs.Item(1)
            rqsttbl = lblrs.Item(2)
            rcorcmnds = lblrs.Item(3)

            eleuserstr = lblrs.Item(5)

            If rdevname = deviceused Then

                If UCase(tmpuservalue) = UCase(rcorcmnds) Then

                    ' The update matches on the answer text itself, so every row with that exact
                    ' corans for this lab and device is marked together.
                    updatestring = "update LabGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?"
                    updatecmd = New OleDbCommand(updatestring, con)
                    updatecmd.Parameters.AddWithValue("?", gintlabind)
                    updatecmd.Parameters.AddWithValue("?", deviceused)
                    updatecmd.Parameters.AddWithValue("?", rcorcmnds)

                    updatecmd.ExecuteNonQuery()
                    If checkfor_corans() = True Then

                        update_labanswerstable()
                    End If
                End If

            End If
        Loop
        lblrs.Close()
    End Sub
    ''' <summary>
    ''' Sets labsuccess for the current lab and device only if it is not already set, and raises
    ''' gblnlabsuccess only in that case. If no row exists, blnupdate stays False, so the flag is
    ''' raised and the update runs against no rows.
    ''' </summary>
    Private Sub update_labanswerstable()

        Dim blnupdate As Boolean
        Dim updatestring As String
        Dim updatecmd As OleDbCommand
        Dim lblrs As OleDbDataReader
        Dim sqlstring As String

        sqlstring = "select labsuccess from Lab_GUIAnswers where labind=? and devname=?"
        updatecmd = New OleDbCommand(sqlstring, con)
        updatecmd.Parameters.AddWithValue("?", gintlabind)
        updatecmd.Parameters.AddWithValue("?", deviceused)

        lblrs = updatecmd.ExecuteReader

        If lblrs.HasRows Then
            lblrs.Read()
            blnupdate = lblrs.Item(0)
        End If
        lblrs.Close()
        If blnupdate = False Then
            gblnlabsuccess = True
            updatestring = "update Lab_GUIAnswers set labsuccess=yes where labind=? and devname=?"
            updatecmd = New OleDbCommand(updatestring, con)
            updatecmd.Parameters.AddWithValue("?", gintlabind)
            updatecmd.Parameters.AddWithValue("?", deviceused)
            updatecmd.ExecuteNonQuery()

        End If

    End Sub
    ''' <summary>
    ''' Returns True when the count of all answer rows for this lab and device equals the count with
    ''' userans set. For example, 4 rows with 4 answered gives True, while 4 rows with 3 answered
    ''' gives False. With no rows both counts are 0, which also gives True, but checkforuserans
    ''' calls this only after a row matched.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        checkfor_corans = False
        Dim sqlstring As String
        Dim updatecmd As OleDbCommand
        Dim lblrs As OleDbDataReader
        Dim cnt, usranscnt As Integer
        sqlstring = "select count(*) from LabGUI_CorAnswers where labind=? and devname=?"
        updatecmd = New OleDbCommand(sqlstring, con)
        updatecmd.Parameters.AddWithValue("?", gintlabind)
        updatecmd.Parameters.AddWithValue("?", deviceused)

        lblrs = updatecmd.ExecuteReader
        lblrs.Read()

        cnt = lblrs.Item(0)
        lblrs.Close()

        sqlstring = "SELECT count(*) FROM LabGUI_CorAnswers where labind=? and userans = yes and devname=?"

        updatecmd = New OleDbCommand(sqlstring, con)
        updatecmd.Parameters.AddWithValue("?", gintlabind)
        updatecmd.Parameters.AddWithValue("?", deviceused)
        lblrs = updatecmd.ExecuteReader
        lblrs.Read()
        usranscnt = lblrs.Item(0)

        lblrs.Close()
        If cnt = usranscnt Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
        Return checkfor_corans

    End Function
    ''' <summary>
    ''' Closes without sending anything; commands already sent by an earlier OK that exited partway
    ''' remain.
    ''' </summary>
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only a UserClosing reason clears blnisfrunning; other close reasons leave it as it was.
    ''' </summary>
    Private Sub Frmhsrpconfiguration_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing

                blnisfrunning = False

        End Select

    End Sub
    Private Sub Frmhsrpconfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fill_interfacetypecombo()
    End Sub
    ''' <summary>
    ''' Looks up the first row in the device table (named by rdevtble) for deviceused and takes its
    ''' first column as the key. It then lists each row of the interface table (riptbl) whose ref
    ''' equals that key. Column 2 of each row is passed through functocheck_waninterfaces before
    ''' being added. If the device has no row, indexval stays 0 and the query uses ref=0.
    ''' </summary>
    Private Sub fill_interfacetypecombo()
        Dim sqlst As String
        Dim cm As OleDbCommand
        Dim rs As OleDbDataReader
        Dim tmpipadd As String
        Dim indexval As Integer
        tmpipadd = ""

        ' The table name is concatenated and only the device name is a parameter; OleDb "?"
        ' parameters bind by position.
        sqlst = "SELECT * from " & rdevtble & " where dev_name = ? "
        cm = New OleDbCommand(sqlst, con)
        cm.Parameters.AddWithValue("?", deviceused)
        rs = cm.ExecuteReader
        If rs.HasRows Then
            rs.Read()
            indexval = rs.Item(0)
        End If
        rs.Close()
        ' The list is cleared between the two queries, so reloading never duplicates entries.
        cbointerfacetype.Items.Clear()

        cm = New OleDbCommand("select * from " & riptbl & " where ref=" & indexval, con)
        rs = cm.ExecuteReader
        Do While rs.Read
            tmpipadd = rs.Item(2)
            tmpipadd = functocheck_waninterfaces(tmpipadd)
            cbointerfacetype.Items.Add(tmpipadd)

        Loop
        rs.Close()

    End Sub
    ''' <summary>
    ''' Returns True only if every character is an ASCII digit (48 to 57). For example, "12a" fails
    ''' at "a". An empty string skips the loop and returns False, as does a sign or a decimal point,
    ''' so only non-negative whole numbers pass.
    ''' </summary>
    Private Function condtocheck_numeric(ByVal cmdval As String) As Boolean
        condtocheck_numeric = False
        Dim tmpasc As Integer
        Dim tmpstr As String
        Dim tmpchkstr As String = cmdval
        Dim i As Integer
        For i = 1 To Len(cmdval)

            tmpstr = Microsoft.VisualBasic.Left(tmpchkstr, 1)
            tmpasc = Asc(tmpstr)

            If tmpasc >= 48 And tmpasc <= 57 Then
                condtocheck_numeric = True
            Else
                condtocheck_numeric = False
                Exit For

            End If

            ' Drops the first character so that Left reads the next one on the following pass; the
            ' loop count is fixed from the original length.
            tmpchkstr = Microsoft.VisualBasic.Right(tmpchkstr, Len(tmpchkstr) - 1)

        Next i
        Return condtocheck_numeric
    End Function
    ''' <summary>
    ''' Setting Handled discards each typed character, so the interface value comes from choosing a
    ''' listed entry rather than typing.
    ''' </summary>
    Private Sub cbointerfacetype_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbointerfacetype.KeyPress
        e.Handled = True
    End Sub
End Class
