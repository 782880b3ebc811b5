''' <summary>
''' Turns this dialog's IPv6 RIP settings into router commands and scores each command against
''' stored correct answers in an OLE DB database. On load the interface list is filled from the RIP
''' table rows that belong to the current device. OK walks three blocks in a fixed order: unicast
''' routing, then the interface, then the router process. Each command sets the shared prompt and
''' query_rec before calling multicmdlevelcheck2, then passes an encoded answer string to
''' checkfor_userans. That routine marks matching answer rows and sets labsuccess once every row for
''' gintlabind and deviceused is marked.
''' </summary>
Public Class frmipv6ripconfiguration
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Only CloseReason.UserClosing clears blnisfrunning, and Me.Close() from the buttons raises
    ''' that reason too. Other reasons, such as application exit or Windows shutdown, leave the flag
    ''' as it was.
    ''' </summary>
    Private Sub frmipv6ripconfiguration_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' A validation failure exits before Me.Close(), so the form stays open. Commands issued and
    ''' scored earlier in the same click are not undone.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim tmpinterspassvalue As String
        Dim txtint As String
        If Me.chkipv6unicastrouting.Checked = True Then
            prompt = "(config)#"
            query_rec = "ipv6 unicast-routing"
            multicmdlevelcheck2()
            ' For this command the answer key is the bare command text, with no prefix.
            tmpinterspassvalue = "ipv6 unicast-routing"
            checkfor_userans(tmpinterspassvalue)
        End If


        ' The combo box swallows every keystroke, so its Text can only come from the list filled
        ' by fetch_interface.
        If Me.cboselinterface.Text <> "" Then
            txtint = Me.cboselinterface.Text
            prompt = "(config)#"
            query_rec = "interface " + txtint
            multicmdlevelcheck2()

            If Me.txtripprocname.Text <> "" Then
                If condtocheck_processname(Me.txtripprocname.Text) = False Then
                    MsgBox("Invalid RIP Process", , "CYDEVEX")
                    Me.txtripprocname.Text = ""
                    Me.txtripprocname.Focus()
                    Exit Sub
                Else
                    prompt = "(config-if)#"
                    query_rec = "ipv6 rip " + Me.txtripprocname.Text + " enable"
                    multicmdlevelcheck2()
                    ' Interface answers are encoded as interface name, "#", then process name. For
                    ' example, interface X with process ripA gives "X#ripA".
                    tmpinterspassvalue = txtint + "#" + Me.txtripprocname.Text
                    checkfor_userans(tmpinterspassvalue)
                End If
            End If

            ' "no shutdown" is only issued inside the interface block, so it is ignored when no
            ' interface is selected.
            If Me.chknoshutdown.Checked = True Then
                prompt = "(config-if)#"
                query_rec = "no shutdown"
                multicmdlevelcheck2()
                tmpinterspassvalue = txtint + "#no shutdown"
                checkfor_userans(tmpinterspassvalue)
            End If
        End If

        ' The router block runs whether or not an interface was chosen. Maximum-paths and timers
        ' are nested inside it, so they are skipped when no router process name is given.
        If Me.txtripprocessname1.Text <> "" Then
            If condtocheck_processname(Me.txtripprocessname1.Text) = False Then
                MsgBox("Invalid RIP router Process", , "CYDEVEX")
                Me.txtripprocessname1.Text = ""
                Me.txtripprocessname1.Focus()
                Exit Sub
            Else
                prompt = "(config)#"
                query_rec = "ipv6 router rip " + Me.txtripprocessname1.Text
                multicmdlevelcheck2()
                tmpinterspassvalue = "router#" + Me.txtripprocessname1.Text
                checkfor_userans(tmpinterspassvalue)
            End If
            If Me.txtmaximumpaths.Text <> "" Then
                If condtocheckmaximumpaths(Me.txtmaximumpaths.Text) = False Then
                    MsgBox("Invalid maximum-path", , "CYDEVEX")
                    Me.txtmaximumpaths.Text = ""
                    Me.txtmaximumpaths.Focus()
                    Exit Sub
                End If
                prompt = "(config-router)#"
                query_rec = "maximum-paths " + Me.txtmaximumpaths.Text
                multicmdlevelcheck2()
                ' The answer carries only the number, for example 4 gives "router#4".
                tmpinterspassvalue = "router#" + Me.txtmaximumpaths.Text
                checkfor_userans(tmpinterspassvalue)
            End If

            ' All four timer fields must be non-empty. If any one is blank, the whole timers
            ' command is skipped without a message. Each field is then validated in order, and the
            ' first bad one is cleared and focused.
            If Me.txttimer1.Text <> "" And Me.txttimer2.Text <> "" And Me.txttimer3.Text <> "" And Me.txttimer4.Text <> "" Then
                If condtochecktimervalue(Me.txttimer1.Text) = False Then
                    MsgBox("Invalid timer value", , "CYDEVEX")
                    Me.txttimer1.Text = ""
                    Me.txttimer1.Focus()
                    Exit Sub
                End If
                If condtochecktimervalue(Me.txttimer2.Text) = False Then
                    MsgBox("Invalid timer value", , "CYDEVEX")
                    Me.txttimer2.Text = ""
                    Me.txttimer2.Focus()
                    Exit Sub
                End If
                If condtochecktimervalue(Me.txttimer3.Text) = False Then
                    MsgBox("Invalid timer value", , "CYDEVEX")
                    Me.txttimer3.Text = ""
                    Me.txttimer3.Focus()
                    Exit Sub
                End If
                If condtochecktimervalue(Me.txttimer4.Text) = False Then
                    MsgBox("Invalid timer value", , "CYDEVEX")
                    Me.txttimer4.Text = ""
                    Me.txttimer4.Focus()
                    Exit Sub
                End If
                prompt = "(config-router)#"
                query_rec = "timers " + Me.txttimer1.Text + " " + Me.txttimer2.Text + " " + Me.txttimer3.Text + " " + Me.txttimer4.Text
                multicmdlevelcheck2()
                ' Timers 30, 180, 180 and 240 produce "router#30#180#180#240".
                tmpinterspassvalue = "router#" + Me.txttimer1.Text + "#" + Me.txttimer2.Text + "#" + Me.txttimer3.Text + "#" + Me.txttimer4.Text
                checkfor_userans(tmpinterspassvalue)
            End If

        End If

        ' The form is only reached and closed here after every requested command has passed
        ' validation.
        Me.Close()
    End Sub


    ''' <summary>
    ''' Clears gblnlabsuccess first, so only update_labanswerstable during this call can set it. The
    ''' routine reads every answer row for the lab and device and compares column 3 with the user's
    ''' value. On a match it sets userans on all rows with that corans, then checks whether the
    ''' device is now complete.
    ''' </summary>
    Private Sub checkfor_userans(ByVal tmpuservalue As String)

        gblnlabsuccess = False

        Dim cmd As OleDb.OleDbCommand
        Dim cmd1 As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim tmpdev_str As String = ""
        Dim tmpcmdcontext As String = ""
        Dim tmpuserans As String = ""
        Dim tmpcorans As String = ""
        Dim str As String

        '===============================================================================
        cmd = New OleDb.OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr = cmd.ExecuteReader
        Do While dr.Read
            tmpdev_str = dr(1)
            tmpcmdcontext = dr(2)
            tmpcorans = dr(3)
            str = dr(5)

            If tmpdev_str = deviceused Then
                ' UCase makes the match case-insensitive, so "IPV6 UNICAST-ROUTING" matches "ipv6
                ' unicast-routing".
                If UCase(tmpuservalue) = UCase(tmpcorans) Then
                    cmd1 = New OleDb.OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    cmd1.Parameters.AddWithValue("@devname", If(deviceused, ""))
                    cmd1.Parameters.AddWithValue("@corans", If(tmpcorans, ""))
                    cmd1.ExecuteNonQuery()
                    ' Completion is rechecked after each match. update_labanswerstable itself only
                    ' acts on the first transition to success.
                    If checkfor_corans() = True Then
                        update_labanswerstable()
                    End If
                End If
            End If
        Loop
        dr.Close()
        '=============================================================================
    End Sub


    ''' <summary>
    ''' Counts all answer rows for the lab and device, then those with userans set. It returns True
    ''' only when the two counts are equal, for example 5 and 5. With 3 of 5 marked it returns
    ''' False.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim intorders As Integer
        Dim intaddans As Integer
        '===============================================================================
        cmd = New OleDb.OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr = cmd.ExecuteReader()
        dr.Read()
        intorders = CInt(dr.Item(0))
        dr.Close()
        '===============================================================================
        cmd = New OleDb.OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr = cmd.ExecuteReader()
        dr.Read()
        intaddans = CInt(dr.Item(0))
        dr.Close()
        '========================================================================
        If intorders = intaddans Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads the device's current labsuccess value. If no row exists, tmplabvalue keeps its default
    ''' of False.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim tmplabvalue As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        cmd = New OleDb.OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            tmplabvalue = CBool(dr.Item(0))
        End If
        dr.Close()

        ' The flag and the row are only set when labsuccess was False, so a lab already passed
        ' does not report success again.
        If tmplabvalue = False Then
            gblnlabsuccess = True
            cmd = New OleDb.OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cmd.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Accepts any numeric text below 3600, including 0. For example, 3599 passes and 3600 fails.
    ''' </summary>
    Private Function condtochecktimervalue(ByVal cmdval As String) As Boolean
        Dim valid As Boolean = False
        If IsNumeric(cmdval) AndAlso CDbl(cmdval) < 3600 Then
            valid = True
        End If
        Return valid
    End Function
    ''' <summary>
    ''' Accepts 1 through 64 inclusive. For example, 0 and 65 fail.
    ''' </summary>
    Private Function condtocheckmaximumpaths(ByVal cmdval As String) As Boolean
        Dim valid As Boolean = False
        If IsNumeric(cmdval) AndAlso (CDbl(cmdval) >= 1 And CDbl(cmdval) <= 64) Then
            valid = True
        End If
        Return valid
    End Function


    ''' <summary>
    ''' Accepts only ASCII letters and digits, at most 40 characters. The loop peels off the first
    ''' character each pass and stops at the first invalid one. For example, "rip1" passes, while
    ''' "rip-1" fails at "-". An empty string never enters the loop, so charvalid stays False and
    ''' the name is rejected.
    ''' </summary>
    Private Function condtocheck_processname(ByVal cmdval As String) As Boolean

        Dim totlen As Integer
        Dim tmpstr As String
        Dim tmpchar As String
        Dim tmpval As Integer
        Dim i As Integer
        Dim result As Boolean
        Dim charvalid As Boolean
        totlen = Len(cmdval)
        tmpstr = cmdval

        For i = 1 To Len(cmdval)
            tmpchar = Strings.Left(tmpstr, 1)
            tmpval = Asc(tmpchar)

            If ((tmpval >= Asc("0") And tmpval <= Asc("9")) Or (tmpval >= Asc("A") And tmpval <= Asc("Z")) Or (tmpval >= Asc("a") And tmpval <= Asc("z"))) Then
                charvalid = True
            Else
                charvalid = False
                Exit For
            End If
            tmpstr = Strings.Right(tmpstr, Len(tmpstr) - 1)
        Next i
        result = False
        ' Length is checked after the character scan, so 41 valid characters still fail.
        If (totlen <= 40 And charvalid = True) Then
            result = True
        End If
        Return result

    End Function


    ''' <summary>
    ''' Marking every key handled stops free typing, so only listed interfaces can be chosen.
    ''' </summary>
    Private Sub cboselinterface_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboselinterface.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Only digits and control keys such as Backspace reach the box. The timer boxes below use the
    ''' same filter.
    ''' </summary>
    Private Sub txtmaximumpaths_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtmaximumpaths.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub txttimer1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txttimer1.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub txttimer2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txttimer2.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub txttimer3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txttimer3.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub txttimer4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txttimer4.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub frmipv6ripconfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fetch_interface()
    End Sub

    ''' <summary>
    ''' Looks up the device index first, then adds each int_name row from riptbl whose ref matches
    ''' it. Each name passes through functocheck_waninterfaces before it is listed.
    ''' </summary>
    Private Sub fetch_interface()
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim interfacename As String = ""
        Dim devindex As Integer
        devindex = functoret_devindex()
        cmd = New OleDb.OleDbCommand("select int_name from " & riptbl & " where ref=" & devindex, con)
        dr = cmd.ExecuteReader()
        Do While dr.Read
            interfacename = dr(0)
            interfacename = functocheck_waninterfaces(interfacename)
            Me.cboselinterface.Items.Add(interfacename)
        Loop
        dr.Close()
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row whose dev_name equals deviceused, or 0 when no row
    ''' matches.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim tmpdevindex As Integer
        cmd = New OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            tmpdevindex = dr(0)
        End If
        dr.Close()

        Return tmpdevindex
    End Function
End Class
