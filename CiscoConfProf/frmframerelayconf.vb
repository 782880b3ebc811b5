' A Windows form that lets the user pick a router interface and enter a frame-relay map IP, DLCI
' number and LMI type. Each choice becomes a command string in the shared query_rec, with the
' matching prompt, and is passed to multicmdlevelcheck2. Map and DLCI commands also go to
' L2frame_check. After each command an expected-answer string is built and matched against
' LabGUI_CorAnswers rows for the current lab and device. When all of those rows are marked
' answered, Lab_GUIAnswers is flagged successful. State is shared through globals such as con,
' deviceused, gintlabind, prompt, query_rec and blnisfrunning.
Imports System.Data.OleDb

Public Class frmframerelayconf

    ''' <summary>
    ''' Only a user-initiated close clears blnisfrunning here; the OK and Cancel buttons clear it
    ''' themselves before calling Close.
    ''' </summary>
    Private Sub frmframerelayconf_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub

    Private Sub frmframerelayconf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fill_interfacetypecombo()
    End Sub

    ''' <summary>
    ''' Returns True only when every character is an ASCII digit (48–57), e.g. "102" gives True and
    ''' "1a" stops at "a" with False. It works by taking the leftmost character and then trimming it
    ''' off. An empty string never enters the loop and returns False.
    ''' </summary>
    Private Function condtocheck_numeric(ByVal cmdval As String) As Boolean
        Dim tmpnumchk As Boolean = False
        Dim txtval As Integer
        Dim tmpst As String
        Dim tmpvalno As String = cmdval
        For cnt = 1 To Len(cmdval)
            tmpst = Microsoft.VisualBasic.Left(tmpvalno, 1)
            txtval = Asc(tmpst)
            If (txtval >= 48 And txtval <= 57) Then
                tmpnumchk = True
            Else
                tmpnumchk = False
                Exit For
            End If
            tmpvalno = Microsoft.VisualBasic.Right(tmpvalno, Len(tmpvalno) - 1)
        Next
        Return tmpnumchk
    End Function

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        blnisfrunning = False
        Me.Close()
    End Sub

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim tmpifname As String = ""
        Dim tmparrayval() As String
        Dim tmpval As Integer
        Dim tmpnewifname As String
        Dim str1, str2, str3, str4, str5 As String
        If cbointerfacetype.Text = "" Then
            MsgBox("Select the interface type for which you want to assign the ip address ", MsgBoxStyle.OkOnly, "Frame-Relay Configuration")
            cbointerfacetype.Focus()
            Exit Sub
        Else
            tmpifname = cbointerfacetype.Text
            ' A dot marks a subinterface such as "Serial0/0.1". It gets the point-to-point keyword
            ' here and the "(config-subif)#" prompt below.
            tmpval = InStr(tmpifname, ".")
            ' The interface command is issued at global-config level. The prompt is then switched
            ' to interface level before the frame-relay commands that follow.
            prompt = "(config)#"
            If tmpval > 0 Then
                query_rec = "interface " & tmpifname & " point-to-point"
            Else
                tmparrayval = Split(tmpifname, "/")
                If UBound(tmparrayval) > 0 Then
                    ' WAN slot names are rewritten into router form. For example, "WAN
                    ' Slot1/Serial0" splits into "WAN Slot1" and "Serial0", giving str2="1",
                    ' str4="Serial" and str5="0", so the result is "Serial1/0". Only the first two
                    ' parts of the split are used.
                    If InStr(UCase(tmpifname), "WAN SLOT") > 0 Then
                        str1 = tmparrayval(0)
                        str2 = Microsoft.VisualBasic.Right(str1, 1)
                        str3 = (tmparrayval(1))
                        str4 = Microsoft.VisualBasic.Left(str3, (Len(str3) - 1))
                        str5 = Microsoft.VisualBasic.Right(str3, 1)
                        tmpnewifname = str4 & str2 & "/" & str5
                        tmpifname = tmpnewifname
                        query_rec = "interface " & tmpifname
                    Else
                        query_rec = "interface " & tmpifname
                    End If
                Else
                    query_rec = "interface " & tmpifname
                End If
            End If
            multicmdlevelcheck2()
            If tmpval > 0 Then
                prompt = "(config-subif)#"
            Else
                prompt = "(config-if)#"
            End If
            Dim tmpcurr_modemcmd, tmpexpecteddata As String
            ' Main-interface path: a map IP must pass CheckValidate, a map IP requires a DLCI, and
            ' any DLCI must be all digits and within 16–1007. Each failure clears the field,
            ' focuses it and leaves the form open.
            If prompt = "(config-if)#" Then
                If txtmapip.Text <> "" Then
                    If Not CheckValidate(txtmapip.Text) Then
                        MsgBox("Enter valid mapping ip address", MsgBoxStyle.OkOnly, "Frame-Relay Configuration")
                        txtmapip.Text = ""
                        txtmapip.Focus()
                        Exit Sub
                    End If
                End If
                If txtmapip.Text <> "" Then
                    If txtdlcino.Text = "" Then
                        MsgBox("Enter the DLCI number", MsgBoxStyle.OkOnly, "Frame-Relay Configuration")
                        txtdlcino.Focus()
                        Exit Sub
                    End If
                End If
                If txtdlcino.Text <> "" Then
                    If condtocheck_numeric(txtdlcino.Text) Then
                        ' The digit check above guarantees the text converts implicitly to a
                        ' number for these range comparisons.
                        If (txtdlcino.Text >= 16 And txtdlcino.Text <= 1007) Then
                        Else
                            MsgBox("The DLCI number must be between 16-1007", MsgBoxStyle.OkOnly, "Frame-Relay Configuration")
                            txtdlcino.Text = ""
                            txtdlcino.Focus()
                            Exit Sub
                        End If
                    Else
                        MsgBox("Enter valid DLCI number", MsgBoxStyle.OkOnly, "Frame-Relay Configuration")
                        txtdlcino.Text = ""
                        txtdlcino.Focus()
                        Exit Sub
                    End If
                End If
                If txtmapip.Text <> "" Then
                    ' The map command is only sent when a map IP is present, so a DLCI entered
                    ' alone on a main interface is validated but not used.
                    query_rec = "frame-relay map ip " & txtmapip.Text & " " & txtdlcino.Text & " broadcast"
                    multicmdlevelcheck2()
                    L2frame_check()
                    tmpcurr_modemcmd = tmpifname & "#" & txtmapip.Text & "#" & txtdlcino.Text
                    checkforuserans(tmpcurr_modemcmd)
                End If
                If cbolmitype.Text <> "" Then
                    Dim lmitypeval As String = cbolmitype.Text
                    prompt = "(config-if)#"
                    query_rec = "frame-relay lmi-type " & lmitypeval
                    multicmdlevelcheck2()
                    ' LMI answers use the form interface#lmitype and are checked independently of
                    ' the map command.
                    tmpexpecteddata = tmpifname & "#" & lmitypeval
                    checkforuserans(tmpexpecteddata)
                End If
            ElseIf prompt = "(config-subif)#" Then
                ' Subinterface path: only the DLCI matters. With an empty DLCI, nothing beyond the
                ' interface command is issued, yet the form still closes.
                If txtdlcino.Text <> "" Then
                    If condtocheck_numeric(txtdlcino.Text) Then
                        If (txtdlcino.Text >= 16 And txtdlcino.Text <= 1007) Then
                        Else
                            MsgBox("The DLCI number must be between 16-1007", MsgBoxStyle.OkOnly, "Frame-Relay Configuration")
                            txtdlcino.Text = ""
                            txtdlcino.Focus()
                            Exit Sub
                        End If
                    Else
                        MsgBox("Enter valid DLCI number", MsgBoxStyle.OkOnly, "Frame-Relay Configuration")
                        txtdlcino.Text = ""
                        txtdlcino.Focus()
                        Exit Sub
                    End If
                    query_rec = "frame-relay interface-dlci " & txtdlcino.Text
                    multicmdlevelcheck2()
                    L2frame_check()
                    tmpcurr_modemcmd = tmpifname & "#" & txtdlcino.Text
                    checkforuserans(tmpcurr_modemcmd)
                End If
            End If
        End If
        ' Reached on every successful path, including when no optional field was filled in.
        blnisfrunning = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Resets gblnlabsuccess first, so after the call it is True only if this answer completed the
    ''' lab. Every row whose column 3 matches the user value, ignoring case, gets userans set to
    ''' true. Completion is then rechecked after each such update.
    ''' </summary>
    Private Sub checkforuserans(ByVal tmpuservalue As String)
        gblnlabsuccess = False
        Dim cmd As OleDbCommand
        Dim cmd1 As OleDbCommand
        Dim reader As OleDbDataReader
        Dim tmpcorectdev As String
        Dim str1, tmpcorectans, tmpanstoupdate As String
        ' OLE DB binds "?" parameters by position, so AddWithValue calls must follow the order of
        ' placeholders in the SQL.
        cmd = New OleDbCommand("select * from LabGUI_CorAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("?", gintlabind)
        cmd.Parameters.AddWithValue("?", deviceused)
        reader = cmd.ExecuteReader
        Do While reader.Read()
            tmpcorectdev = reader(1)
            tmpcorectans = reader(2)
            str1 = reader(3)
            tmpanstoupdate = reader(5)
            ' The query already filters on devname; this case-sensitive comparison applies the
            ' same filter again in code.
            If tmpcorectdev = deviceused Then
                If UCase(tmpuservalue) = UCase(str1) Then
                    cmd1 = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", con)
                    cmd1.Parameters.AddWithValue("?", gintlabind)
                    cmd1.Parameters.AddWithValue("?", deviceused)
                    cmd1.Parameters.AddWithValue("?", str1)
                    cmd1.ExecuteNonQuery()
                    If checkfor_corans() Then
                        update_labanswerstable()
                    End If
                End If
            End If
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Marks the lab as succeeded only if labsuccess is not already set, so gblnlabsuccess is
    ''' raised only on first success. If no row exists, CorrectAns stays False, the update runs
    ''' against no rows and gblnlabsuccess still becomes True.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim CorrectAns As Boolean
        cmd = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("?", gintlabind)
        cmd.Parameters.AddWithValue("?", deviceused)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            CorrectAns = reader(0)
        End If
        reader.Close()
        If CorrectAns = False Then
            gblnlabsuccess = True
            cmd = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=? and devname=?", con)
            cmd.Parameters.AddWithValue("?", gintlabind)
            cmd.Parameters.AddWithValue("?", deviceused)
            cmd.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the total row count for this lab and device equals the count with userans
    ''' = yes. For example, 3 of 3 gives True and 2 of 3 gives False. It is only called after a
    ''' match has been marked, so at least one row exists.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim returnval As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim tmpcont, tmpnoofcans As Integer
        cmd = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("?", gintlabind)
        cmd.Parameters.AddWithValue("?", deviceused)
        reader = cmd.ExecuteReader
        reader.Read()
        tmpcont = reader(0)
        reader.Close()
        cmd = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=? and userans = yes and devname=?", con)
        cmd.Parameters.AddWithValue("?", gintlabind)
        cmd.Parameters.AddWithValue("?", deviceused)
        reader = cmd.ExecuteReader
        reader.Read()
        tmpnoofcans = reader(0)
        reader.Close()
        If tmpcont = tmpnoofcans Then
            returnval = True
        Else
            returnval = False
        End If
        Return returnval
    End Function

    ''' <summary>
    ''' Looks up the device row and takes its first column as the key into the interface table.
    ''' Column 2 of each interface row is passed through modsave.functocheck_waninterfaces before it
    ''' is listed. If no device row is found, riprid stays 0 and the query uses ref=0.
    ''' </summary>
    Private Sub fill_interfacetypecombo()
        Dim ripcmd As OleDbCommand
        Dim riprid As Integer
        Dim ripreader As OleDbDataReader
        Dim tmpripname As String = ""
        Dim cmdrtr As OleDbCommand
        Dim readerrtr As OleDbDataReader
        cmdrtr = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmdrtr.Parameters.AddWithValue("?", deviceused)
        readerrtr = cmdrtr.ExecuteReader
        If readerrtr.HasRows Then
            readerrtr.Read()
            riprid = readerrtr(0)
        End If
        readerrtr.Close()
        ' Cleared before refilling so the list holds only this device's interfaces.
        cbointerfacetype.Items.Clear()
        ' Table names and the integer key are concatenated into the SQL rather than bound as
        ' parameters.
        ripcmd = New OleDbCommand("select * from " & riptbl & " where ref=" & riprid, con)
        ripreader = ripcmd.ExecuteReader
        Do While ripreader.Read()
            tmpripname = ripreader(2)
            tmpripname = modsave.functocheck_waninterfaces(tmpripname)
            cbointerfacetype.Items.Add(tmpripname)
        Loop
        ripreader.Close()
    End Sub

    ''' <summary>
    ''' Swallowing keystrokes limits the combo to list selection, so its Text is always a listed
    ''' interface name for butok_Click to parse.
    ''' </summary>
    Private Sub cbointerfacetype_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbointerfacetype.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Map IP and LMI fields are hidden for subinterfaces because butok_Click ignores them on that
    ''' path. The index guard skips the event when the selection is cleared.
    ''' </summary>
    Private Sub cbointerfacetype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbointerfacetype.SelectedIndexChanged
        Dim tmpiftype As Integer
        Dim tmpifname As String
        If cbointerfacetype.SelectedIndex > -1 Then
            tmpifname = cbointerfacetype.Text
            tmpiftype = InStr(tmpifname, ".")
            If tmpiftype > 0 Then
                lblmapip.Visible = False
                txtmapip.Visible = False
                lbllmitype.Visible = False
                cbolmitype.Visible = False
            Else
                lblmapip.Visible = True
                txtmapip.Visible = True
                lbllmitype.Visible = True
                cbolmitype.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blocks typing so only listed LMI types can reach the lmi-type command.
    ''' </summary>
    Private Sub cbolmitype_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbolmitype.KeyPress
        e.Handled = True
    End Sub

End Class
