' Collects a BGP neighbor's settings in a dialog, turns each filled field into router
' configuration commands, and grades them against stored lab answers. The four octet boxes and the
' numeric boxes filter keystrokes, and the octet boxes auto-advance focus. The OK handler
' validates the fields in a fixed order and builds the neighbor address. For each accepted field
' it sets the shared prompt and query_rec globals and calls multicmdlevelcheck2, first for router
' bgp with the constructor's AS number and then for the router-level command. Each command also
' yields a '#'-joined key that checkfor_userans matches against LabGUI_CorAnswers for the current
' lab and device, and Lab_GUIAnswers is flagged when every row for that device is matched.
Imports System.Data.OleDb
Public Class frmbgpaddneighbor
    Dim strprotsel As String
    ''' <summary>
    ''' Local AS number handed to the constructor; it goes into every router bgp command and starts
    ''' every answer key.
    ''' </summary>
    Dim intautosyno As Integer
    ''' <summary>
    ''' Callers must supply the local AS number here, because this constructor is the only place
    ''' intautosyno is set.
    ''' </summary>
    Sub New(ByVal strprot As String, ByVal intversionnum As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        strprotsel = strprot
        intautosyno = intversionnum
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub txtipadd1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd1.KeyDown
        ' A dot cannot be typed in the octet boxes, so movement between octets comes from these
        ' arrow keys, Tab, or the auto-advance in TextChanged.
        If e.KeyCode = Keys.Right Then
            txtipadd2.Focus()
        End If
    End Sub

    Private Sub txtipadd1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd1.KeyPress
        ' Rejects any key that is neither a digit nor a control character, so Backspace still
        ' works but letters, dots and signs never reach the box.
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtipadd1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd1.TextChanged
        ' The check runs only once three characters are present. For example, "25" waits, "255"
        ' moves focus to the next octet, and "256" shows the error, clears the box and keeps focus
        ' here. Clearing fires TextChanged again with length 0, which passes through untouched.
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

    Private Sub txtipadd2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd2.KeyDown
        ' Left and Right step between neighboring octet boxes.
        If e.KeyCode = Keys.Right Then
            txtipadd3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd1.Focus()
        End If
    End Sub

    Private Sub txtipadd2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd2.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtipadd2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd2.TextChanged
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

    Private Sub txtipadd3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd2.Focus()
        End If
    End Sub

    Private Sub txtipadd3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd3.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtipadd3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd3.TextChanged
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

    Private Sub txtipadd4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd4.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd3.Focus()
        End If
    End Sub

    Private Sub txtipadd4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd4.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only digits reach the remote AS box; its numeric range is enforced later by check_asnumber.
    ''' </summary>
    Private Sub txtremoteasnumber_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtremoteasnumber.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim tmpuservalue, tmpneighboraddress As String
        ' Cleared at the start of each click so that it reflects only this click;
        ' update_labanswerstable is what raises it.
        gblnlabsuccess = False
        tmpneighboraddress = ""
        ' The octets are joined when any box is filled, even with gaps. For example,
        ' "10","","0","1" gives "10..0.1", and judging that is left to CheckValidate. If all four
        ' boxes are empty the address stays empty and every address-based command below is
        ' skipped.
        If txtipadd1.Text <> "" Or txtipadd2.Text <> "" Or txtipadd3.Text <> "" Or txtipadd4.Text <> "" Then
            tmpneighboraddress = txtipadd1.Text + "." + txtipadd2.Text + "." + txtipadd3.Text + "." + txtipadd4.Text
        End If
        If tmpneighboraddress <> "" Then
            ' A failed address check exits before any command has been issued or graded.
            If CheckValidate(tmpneighboraddress) = False Then
                MsgBox("Invalid neighbor ip address", , "CYDEVEX")
                txtipadd1.Focus()
                Exit Sub
            End If
        End If

        If txtremoteasnumber.Text <> "" Then
            If check_asnumber(txtremoteasnumber.Text) = False Then
                MsgBox("Invalid remote AS number", , "CYDEVEX")
                txtremoteasnumber.Text = ""
                txtremoteasnumber.Focus()
                Exit Sub
            End If
        End If

        If txtbgpnegname.Text = "" And tmpneighboraddress <> "" And txtremoteasnumber.Text <> "" Then
            ' Each command is sent as a pair: router bgp at the (config)# prompt, then the
            ' router-level command at (config-router)#, both through the shared prompt and
            ' query_rec globals.
            prompt = "(config)#"
            query_rec = "router bgp " & intautosyno
            multicmdlevelcheck2()
            prompt = "(config-router)#"
            query_rec = "neighbor " & tmpneighboraddress & " remote-as " & txtremoteasnumber.Text
            multicmdlevelcheck2()

            tmpuservalue = intautosyno & "#" & tmpneighboraddress & "#" & txtremoteasnumber.Text
            checkfor_userans(tmpuservalue)
        End If

        ' Fields are checked one after another. A bad value here exits after the commands above
        ' were already issued and graded, and Exit Sub skips Me.Close, so the dialog stays open
        ' for correction.
        If txtbgpweight.Text <> "" Then
            If check_bgpweight(txtbgpweight.Text) = False Then
                MsgBox("Invalid bgp weight", , "CYDEVEX")
                txtbgpweight.Text = ""
                txtbgpweight.Focus()
                Exit Sub
            End If

            ' A valid weight entered without a neighbor address issues nothing.
            If tmpneighboraddress <> "" Then

                prompt = "(config)#"
                query_rec = "router bgp " & intautosyno
                multicmdlevelcheck2()
                prompt = "(config-router)#"
                query_rec = "neighbor " & tmpneighboraddress & " weight " & txtbgpweight.Text
                multicmdlevelcheck2()

                tmpuservalue = intautosyno & "#" & tmpneighboraddress & "#" & txtbgpweight.Text
                checkfor_userans(tmpuservalue)
            End If
        End If

        ' Local preference and default metric are router-wide settings, so they need no neighbor
        ' address. Their keys take the form AS#value, for example "100#200".
        If txtbgpdeflocalpref.Text <> "" Then
            If check_bgplocalpreference(txtbgpdeflocalpref.Text) = False Then
                MsgBox("Invalid default local-preference", )
                txtbgpdeflocalpref.Text = ""
                txtbgpdeflocalpref.Focus()
                Exit Sub
            End If

            prompt = "(config)#"
            query_rec = "router bgp " & intautosyno
            multicmdlevelcheck2()
            prompt = "(config-router)#"
            query_rec = "bgp default local-preference " & txtbgpdeflocalpref.Text
            multicmdlevelcheck2()

            tmpuservalue = intautosyno & "#" & txtbgpdeflocalpref.Text
            checkfor_userans(tmpuservalue)
        End If

        If txtdefmetric.Text <> "" Then
            If check_bgpdefmetric(txtdefmetric.Text) = False Then
                MsgBox("Invalid default metric", , "CYDEVEX")
                txtdefmetric.Text = ""
                txtdefmetric.Focus()
                Exit Sub
            End If

            prompt = "(config)#"
            query_rec = "router bgp " & intautosyno
            multicmdlevelcheck2()
            prompt = "(config-router)#"
            query_rec = "default-metric " & txtdefmetric.Text
            multicmdlevelcheck2()

            tmpuservalue = intautosyno & "#" & txtdefmetric.Text
            checkfor_userans(tmpuservalue)
        End If

        ' Shutdown is the one option that demands an address: if it is checked with all octets
        ' empty, the click aborts with a prompt.
        If chkshutdown.Checked = True Then
            If tmpneighboraddress <> "" Then

                prompt = "(config)#"
                query_rec = "router bgp " & intautosyno
                multicmdlevelcheck2()
                prompt = "(config-router)#"
                query_rec = "neighbor  " & tmpneighboraddress & " shutdown"
                multicmdlevelcheck2()

                tmpuservalue = intautosyno & "#" & tmpneighboraddress & "#" & "shutdown"
                checkfor_userans(tmpuservalue)
            Else
                MsgBox("Enter neighbor address", , "CYDEVEX")
                txtipadd1.Focus()
                Exit Sub
            End If
        End If

        ' Without a neighbor address the password is still validated, but no command is issued for
        ' it.
        If txtbgppasswd.Text <> "" Then
            If check_bgppassword(txtbgppasswd.Text) = False Then
                MsgBox("Invalid BGP password", , "CYDEVEX")
                txtbgppasswd.Text = ""
                txtbgppasswd.Focus()
                Exit Sub
            Else
                If tmpneighboraddress <> "" Then
                    prompt = "(config)#"
                    query_rec = "router bgp " & intautosyno
                    multicmdlevelcheck2()
                    prompt = "(config-router)#"
                    query_rec = "neighbor " & tmpneighboraddress & " password " & txtbgppasswd.Text
                    multicmdlevelcheck2()

                    tmpuservalue = intautosyno & "#" & tmpneighboraddress & "#" & txtbgppasswd.Text
                    checkfor_userans(tmpuservalue)

                End If

            End If
        End If

        ' With a peer-group name, the group command is issued first, then the neighbor's
        ' assignment to it, then the group's remote AS. Only the first of these re-enters router
        ' bgp; the later ones reuse the (config-router)# prompt.
        If txtbgpnegname.Text <> "" Then
            If condfor_poolnameand_peergroupcommand(txtbgpnegname.Text) = False Then
                MsgBox("Invalid bgp neighbor name", , "CYDEVEX")
                txtbgpnegname.Text = ""
                txtbgpnegname.Focus()
                Exit Sub
            Else
                prompt = "(config)#"
                query_rec = "router bgp " & intautosyno
                multicmdlevelcheck2()
                prompt = "(config-router)#"
                query_rec = "neighbor  " & txtbgpnegname.Text & " peer-group"
                multicmdlevelcheck2()

                tmpuservalue = intautosyno & "#" & txtbgpnegname.Text & "#" & "peer-group"
                checkfor_userans(tmpuservalue)

                If tmpneighboraddress <> "" Then
                    prompt = "(config-router)#"
                    query_rec = "neighbor " & tmpneighboraddress & " peer-group " & txtbgpnegname.Text
                    multicmdlevelcheck2()

                    tmpuservalue = intautosyno & "#" & tmpneighboraddress & "#" & "peer-group#" & txtbgpnegname.Text
                    checkfor_userans(tmpuservalue)
                End If

                If txtremoteasnumber.Text <> "" Then
                    prompt = "(config-router)#"
                    query_rec = "neighbor " & txtbgpnegname.Text & " remote-as " & txtremoteasnumber.Text
                    multicmdlevelcheck2()

                    tmpuservalue = intautosyno & "#" & txtbgpnegname.Text & "#" & "remote-as#" & txtremoteasnumber.Text
                    checkfor_userans(tmpuservalue)
                End If
            End If
        End If

        ' Reached only when no validation exited, so the dialog closes only after every filled
        ' field was accepted.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Marks every answer row for this lab and device whose stored command equals the key, ignoring
    ''' case. gblnlabsuccess is reset once per OK click, so it is True afterwards if any call in that
    ''' click completed the lab.
    ''' </summary>
    Private Sub checkfor_userans(ByVal tmpuservalue As String)
        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader

        Dim strqry As String

        ' Reads all answer rows for the current lab and device so that each stored command can be
        ' compared with the key.
        tmpcmd = New OleDbCommand("select * from LabGUI_CorAnswers where labind=? and devname=?", con)
        tmpcmd.Parameters.AddWithValue("@labind", gintlabind)
        tmpcmd.Parameters.AddWithValue("@devname", deviceused)
        tmprd = tmpcmd.ExecuteReader
        Dim tmpdevname, tmpprompt, tmpcmdentered, tmpanswerused As String
        While tmprd.Read = True
            tmpdevname = CStr(tmprd.Item(1))
            tmpprompt = CStr(tmprd.Item(2))
            tmpcmdentered = CStr(tmprd.Item(3))
            tmpanswerused = CStr(tmprd.Item(5))
            ' Rows are filtered again in code by exact device name, on top of the query's own
            ' filter.
            If tmpdevname = deviceused Then
                ' UCase on both sides makes the match case-insensitive: "100#grp1#peer-group"
                ' matches "100#GRP1#PEER-GROUP".
                If UCase(tmpuservalue) = UCase(tmpcmdentered) Then
                    ' The update selects rows by the stored answer text rather than by the row
                    ' being read.
                    strqry = "update LabGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?"
                    tmpcmd = New OleDbCommand(strqry, con)
                    tmpcmd.Parameters.AddWithValue("@labind", gintlabind)
                    tmpcmd.Parameters.AddWithValue("@devname", deviceused)
                    tmpcmd.Parameters.AddWithValue("@corans", tmpcmdentered)
                    tmpcmd.ExecuteNonQuery()
                    ' Completion is rechecked after each marked row, so the lab can be flagged by
                    ' the first match that brings the counts level.
                    If checkfor_corans() = True Then
                        update_labanswerstable()

                    End If
                End If
            End If
        End While
        tmprd.Close()
    End Sub
    ''' <summary>
    ''' Returns True when the number of rows for this lab and device equals the number with userans
    ''' set. For example, 3 rows with 3 marked gives True, and 3 with 2 gives False. With no rows
    ''' both counts are 0 and the result is True.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader
        Dim intcorans, intuseranscount As Integer

        tmpcmd = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=? and devname=?", con)
        tmpcmd.Parameters.AddWithValue("@labind", gintlabind)
        tmpcmd.Parameters.AddWithValue("@devname", deviceused)
        tmprd = tmpcmd.ExecuteReader
        tmprd.Read()
        intcorans = CInt(tmprd.Item(0))
        tmprd.Close()

        tmpcmd = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=? and userans = yes and devname=?", con)
        tmpcmd.Parameters.AddWithValue("@labind", gintlabind)
        tmpcmd.Parameters.AddWithValue("@devname", deviceused)
        tmprd = tmpcmd.ExecuteReader
        tmprd.Read()
        intuseranscount = CInt(tmprd.Item(0))
        tmprd.Close()
        If intcorans = intuseranscount Then
            checkfor_corans = True

        Else
            checkfor_corans = False
        End If
    End Function
    ''' <summary>
    ''' Flags the lab as succeeded for this device only when labsuccess was not already set, so
    ''' gblnlabsuccess is raised only on the click that first completes it. When no row exists,
    ''' blnsuccess keeps its default False, so the global is still raised and the update changes no
    ''' rows.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader
        Dim blnsuccess As Boolean
        tmpcmd = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=? and devname=?", con)
        tmpcmd.Parameters.AddWithValue("@labind", gintlabind)
        tmpcmd.Parameters.AddWithValue("@devname", deviceused)
        tmprd = tmpcmd.ExecuteReader
        If tmprd.HasRows = True Then
            tmprd.Read()
            blnsuccess = CBool(tmprd.Item(0))
        End If
        tmprd.Close()

        If blnsuccess = False Then
            gblnlabsuccess = True
            tmpcmd = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=? and devname=?", con)
            tmpcmd.Parameters.AddWithValue("@labind", gintlabind)
            tmpcmd.Parameters.AddWithValue("@devname", deviceused)
            tmpcmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Accepts names of 1–40 characters made only of ASCII digits and letters (codes 48–57, 65–90,
    ''' 97–122). It takes the first character, tests it and trims it off, stopping at the first
    ''' other character: "GRP1" passes and "GRP_1" fails at "_". An empty string never enters the
    ''' loop, leaves blnparsechk False and fails.
    ''' </summary>
    Private Function condfor_poolnameand_peergroupcommand(ByVal cmndvalue As String) As Boolean
        Dim scnt, i As Integer
        Dim blnparsechk, blnreturn As Boolean
        Dim tmpleft, tmpcmd As String
        scnt = Len(cmndvalue)
        tmpcmd = cmndvalue
        For i = 1 To Len(cmndvalue)
            tmpleft = Microsoft.VisualBasic.Left(tmpcmd, 1)
            scnt = Asc(tmpleft)
            If (scnt >= 48 And scnt <= 57) Or (scnt >= 65 And scnt <= 90) Or (scnt >= 97 And scnt <= 122) Then
                blnparsechk = True
            Else
                blnparsechk = False
                Exit For
            End If
            tmpcmd = Microsoft.VisualBasic.Right(tmpcmd, Len(tmpcmd) - 1)
        Next

        blnreturn = False
        If Len(cmndvalue) <= 40 Then
            If blnparsechk = True Then
                blnreturn = True
            End If
        Else
            blnreturn = False
        End If
        Return blnreturn
    End Function
    ''' <summary>
    ''' Uses the same rule as the peer-group name check: 1–40 ASCII letters and digits, so spaces
    ''' and symbols are refused.
    ''' </summary>
    Private Function check_bgppassword(ByVal cmdval As String) As Boolean
        Dim i, cnt As Integer
        Dim blnret, blnparsechk As Boolean
        Dim tmpcmd, tmpleft As String

        cnt = Len(cmdval)
        tmpcmd = cmdval
        For i = 1 To Len(cmdval)
            tmpleft = Microsoft.VisualBasic.Left(tmpcmd, 1)
            cnt = Asc(tmpleft)
            If (cnt >= 48 And cnt <= 57) Or (cnt >= 65 And cnt <= 90) Or (cnt >= 97 And cnt <= 122) Then
                blnparsechk = True

            Else
                blnparsechk = False
                Exit For
            End If
            tmpcmd = Microsoft.VisualBasic.Right(tmpcmd, Len(tmpcmd) - 1)

        Next

        blnret = False

        If Len(cmdval) <= 40 Then
            If blnparsechk = True Then
                blnret = True
            Else
                blnret = False

            End If
        Else
            blnret = False

        End If
        Return blnret
    End Function
    Private Function check_bgpdefmetric(ByVal cmndvalue As String) As Boolean
        Dim blnret As Boolean
        blnret = False

        ' AndAlso lets IsNumeric guard CDbl, so non-numeric text returns False instead of
        ' throwing. The accepted range is 0 to 4294967295, the full unsigned 32-bit span.
        If IsNumeric(cmndvalue) AndAlso (CDbl(cmndvalue) >= 0 And CDbl(cmndvalue) <= 4294967295) Then
            blnret = True
        End If
        Return blnret

    End Function
    Private Function check_bgplocalpreference(ByVal cmndvalue As String) As Boolean
        Dim blnret As Boolean
        blnret = False
        ' Uses the same 0–4294967295 range and IsNumeric guard as the default metric.
        If IsNumeric(cmndvalue) AndAlso (CDbl(cmndvalue) >= 0 And CDbl(cmndvalue) <= 4294967295) Then
            blnret = True
        End If
        Return blnret

    End Function
    Private Function check_bgpweight(ByVal cmndvalue As String) As Boolean
        Dim blnret As Boolean
        blnret = False
        ' Weight accepts 0 to 65535: "65535" passes and "65536" fails.
        If IsNumeric(cmndvalue) AndAlso (CDbl(cmndvalue) >= 0 And CDbl(cmndvalue) <= 65535) Then
            blnret = True
        End If
        Return blnret

    End Function
    Private Function check_asnumber(ByVal cmndvalue As String) As Boolean
        Dim blnret As Boolean
        blnret = False
        ' The remote AS must be between 1 and 64511; 0 and anything from 64512 up are rejected.
        If IsNumeric(cmndvalue) AndAlso (CDbl(cmndvalue) >= 1 And CDbl(cmndvalue) <= 64511) Then
            blnret = True
        End If
        Return blnret
    End Function

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmbgpaddneighbor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim intexit As CloseReason = e.CloseReason
        ' Only a close whose reason is UserClosing clears gblnaddnetclose; any other close reason
        ' leaves the flag as it was.
        If intexit = CloseReason.UserClosing Then
            gblnaddnetclose = False
        End If
    End Sub

    Private Sub txtbgpweight_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtbgpweight.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtbgpdeflocalpref_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtbgpdeflocalpref.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtdefmetric_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefmetric.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The last octet uses the same three-character check as the others, but advances to the remote
    ''' AS box instead of another octet.
    ''' </summary>
    Private Sub txtipadd4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd4.TextChanged
        If Len(txtipadd4.Text) >= 3 Then
            If Val(txtipadd4.Text) >= 0 And Val(txtipadd4.Text) <= 255 Then
                txtremoteasnumber.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtipadd4.Text = ""
                txtipadd4.Focus()
            End If
        End If
    End Sub


End Class
