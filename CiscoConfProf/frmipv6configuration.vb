' Builds router configuration commands from an IPv6 form (global unicast routing, an interface
' address, and IPv6 enabling on an interface) and grades them against stored correct answers. On
' load, the interface list is filled from the current device's interface table. On OK, each
' section that is checked or filled sets the shared prompt and query_rec values and calls
' multicmdlevelcheck2, sending the global-mode command before the interface-mode one. Each
' accepted answer string then goes to checkfor_userans, which marks matching rows in
' LabGUI_CorAnswers for the current lab and device. Once every row is marked, checkfor_userans
' flags the lab as passed in Lab_GUIAnswers. Typed addresses are checked by hand-written parsers
' that also rebuild them as zero-padded hexadecimal groups.
Imports System.Data.OleDb

Public Class frmipv6configuration
    ''' <summary>
    ''' Swallowing every keystroke makes the combo box pick-only, so the interface name always comes
    ''' from the list built by fetch_interface.
    ''' </summary>
    Private Sub cboselinterface_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboselinterface.KeyPress
        e.Handled = True
    End Sub
    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
    Private Sub frmipv6configuration_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' blnisfrunning is cleared only for the UserClosing reason; closes for other reasons, such
        ' as application exit or Windows shutdown, leave it unchanged.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub
    ''' <summary>
    ''' The three sections run independently and in this order. If a later section stops on a
    ''' message box, commands and answers from earlier sections have already been sent and recorded,
    ''' and the form stays open.
    ''' </summary>
    Private Sub butok_Click(sender As Object, e As EventArgs) Handles butok.Click
        Dim strinterface As String
        Dim ipv6address, strcorans As String
        ' The prompt is set to global configuration mode before query_rec is handed to
        ' multicmdlevelcheck2. The answer recorded for grading is the bare command text.
        If chkipv6unicastrouting.Checked = True Then
            prompt = "(config)#"
            query_rec = "ipv6 unicast-routing"
            multicmdlevelcheck2()
            strcorans = "ipv6 unicast-routing"
            checkfor_userans(strcorans)
        End If
        ' The address section runs only when the text box is non-empty. It needs both an interface
        ' and a prefix-length choice before anything is sent.
        If txtipv6address.Text <> "" Then
            If cboselinterface.Text = "" Then
                MsgBox("Select the interface to which configure the address", , "CYDEVEX")
                Exit Sub
            ElseIf cboprefixlength.Text = "" Then
                MsgBox("Select prefix length from drop down box")
                cboprefixlength.Focus()
                Exit Sub
            End If
            prompt = "(config)#"
            ' checktheinterface rewrites "WAN slot" style list entries into the interface name
            ' used in the command. Other entries pass through unchanged.
            strinterface = checktheinterface(cboselinterface.Text)
            query_rec = "interface " & strinterface
            ' The "interface" command is sent here, before the address itself is validated below.
            multicmdlevelcheck2()
            ' "/64" is always written. Any prefix-length choice other than "64" is appended after
            ' a space; for example, "2001:db8::" with "eui-64" becomes "2001:db8::/64 eui-64".
            ' That space is what makes validate_ipv6addresses take the EUI-64 parser.
            If cboprefixlength.Text <> "64" Then
                ipv6address = txtipv6address.Text & "/64" & " " & cboprefixlength.Text
            Else
                ipv6address = txtipv6address.Text & "/64"
            End If
            ' On an invalid address, the text box is cleared and the handler exits, skipping the
            ' IPv6-enable section and leaving the form open.
            If validate_ipv6addresses(ipv6address) = False Then
                MsgBox("Invalid ipv6 address", , "CYDEVEX")
                txtipv6address.Text = ""
                txtipv6address.Focus()
                Exit Sub
            End If
            prompt = "(config-if)#"
            query_rec = "ipv6 address " & ipv6address
            multicmdlevelcheck2()
            ' Interface-mode answers are stored as interface name, "#", then the command argument,
            ' for example "serial1/0#2001:db8::/64". Rows in LabGUI_CorAnswers must use the same
            ' shape to match.
            strcorans = strinterface & "#" & ipv6address
            checkfor_userans(strcorans)
        End If
        ' Enabling IPv6 needs only an interface. It re-enters that interface with its own
        ' "interface" command, even if the address section already did.
        If chkipv6enable.Checked = True Then
            If cboselinterface.Text = "" Then
                MsgBox("Select interface , to enable ipv6 on the interface", , "CYDEVEX")
                cboselinterface.Focus()
                Exit Sub
            End If
            prompt = "(config)#"
            strinterface = checktheinterface(cboselinterface.Text)
            query_rec = "interface " & strinterface
            multicmdlevelcheck2()
            prompt = "(config-if)#"
            query_rec = "ipv6 enable"
            multicmdlevelcheck2()
            strcorans = strinterface & "#" & "ipv6 enable"
            checkfor_userans(strcorans)
        End If
        ' Closing from here after all sections succeed goes through the FormClosing handler above.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Grades one answer string against every correct-answer row for the current lab and device. On
    ''' a case-insensitive match, it sets that row's userans flag and then checks whether the whole
    ''' device is complete.
    ''' </summary>
    Private Sub checkfor_userans(tmpuservalue As String)
        ' gblnlabsuccess is reset on every call. Only update_labanswerstable sets it back to True,
        ' and only on the call that first completes the lab.
        gblnlabsuccess = False
        Dim strdevname As String
        Dim strcorans As String
        Dim strcmndseq As String
        Dim blnuserans As String
        ' gintlabind is placed straight into the SQL text, while the device name goes in as an
        ' OleDb positional parameter. OleDb binds by order, not by the "@devname" name.
        Dim cmdd As New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmdd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        Dim rdr As OleDbDataReader = cmdd.ExecuteReader
        Dim cmd2 As OleDbCommand
        Do While rdr.Read
            ' Columns are read by position: 1 is the device name, 2 the command sequence, 3 the
            ' correct answer, and 5 the user-answer flag. Only columns 1 and 3 affect the result.
            strdevname = rdr(1)
            strcmndseq = rdr(2)
            strcorans = rdr(3)
            blnuserans = rdr(5)
            If (strdevname = deviceused) Then
                ' UCase on both sides makes the match case-insensitive; apart from case, the
                ' strings must be equal character for character.
                If (UCase(tmpuservalue) = UCase(strcorans)) Then
                    ' The update matches on device and answer text rather than on a row key, so
                    ' every row for this lab and device with the same correct answer is marked at
                    ' once.
                    cmd2 = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    cmd2.Parameters.AddWithValue("@devname", If(deviceused, ""))
                    cmd2.Parameters.AddWithValue("@corans", If(strcorans, ""))
                    cmd2.ExecuteNonQuery()
                    Dim blnresult As Boolean
                    ' The completion check runs after each individual match. The lab can therefore
                    ' be flagged in the middle of the loop, as soon as the last unmarked row is
                    ' set.
                    blnresult = checkfor_corans()
                    If blnresult = True Then
                        update_labanswerstable()
                    End If
                End If
            End If
        Loop
        rdr.Close()
    End Sub
    ''' <summary>
    ''' Returns True when the number of rows for this lab and device equals the number already
    ''' marked with userans = yes. For example, with 3 rows and 3 marked it returns True; with 3
    ''' rows and 2 marked it returns False.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim rowcount, intcounter As Integer
        Dim cmnd As OleDbCommand
        Dim rdr As OleDbDataReader
        cmnd = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmnd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        rdr = cmnd.ExecuteReader
        rdr.Read()
        rowcount = rdr(0)
        rdr.Close()
        ' The second query adds only the userans filter, so both counts cover the same lab and
        ' device rows.
        cmnd = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        cmnd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        rdr = cmnd.ExecuteReader
        rdr.Read()
        intcounter = rdr(0)
        rdr.Close()
        If rowcount = intcounter Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
    ''' <summary>
    ''' Marks the lab as passed for this device, but only the first time. The global success flag is
    ''' raised only when labsuccess was previously false.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim labsuccess As Boolean
        Dim cmnd As OleDbCommand
        Dim rdr As OleDbDataReader
        cmnd = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        cmnd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        rdr = cmnd.ExecuteReader
        ' If no Lab_GUIAnswers row exists, labsuccess keeps its default of False. The flag is
        ' still raised, and the update below then affects no rows.
        If rdr.HasRows = True Then
            rdr.Read()
            labsuccess = rdr(0)
        End If
        rdr.Close()
        If labsuccess = False Then
            gblnlabsuccess = True
            cmnd = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            cmnd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cmnd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Only names that contain "/" and the text "WAN SLOT" (in any case) are rewritten. The last
    ''' character before the slash becomes the slot number, and the last character after it becomes
    ''' the port. For example, "WAN slot1/serial0" gives "serial1/0".
    ''' </summary>
    Private Function checktheinterface(ByVal strinttype As String) As String
        Dim tmpstr As String
        Dim arrstr1() As String = Split(strinttype, "/")
        If UBound(arrstr1) > 0 Then
            If InStr(UCase(strinttype), "WAN SLOT") > 0 Then
                Dim strv, strv2, strv3, strv4 As String
                strv = arrstr1(0)
                strv2 = Microsoft.VisualBasic.Right(strv, 1)
                strv3 = arrstr1(1)
                ' The rewrite assumes slot and port are single characters; only the final
                ' character of each half is moved.
                strv4 = Microsoft.VisualBasic.Left(strv3, Len(strv3) - 1)
                strv3 = Microsoft.VisualBasic.Right(strv3, 1)
                tmpstr = strv4 & strv2 & "/" & strv3
                strinttype = tmpstr
                checktheinterface = strinttype
            Else
                checktheinterface = strinttype
            End If
        Else
            checktheinterface = strinttype
        End If
    End Function
    ''' <summary>
    ''' Decides which parser to use from the text after the first "/". If that text contains a
    ''' space, validateipv6address (the EUI-64 form) is used; otherwise validateipv6address1 (the
    ''' plain prefix-length form) is used. Input with no "/" leaves addressmask empty and is
    ''' reported invalid.
    ''' </summary>
    Private Function validate_ipv6addresses(ByVal cmndvalue As String) As Boolean
        Dim addressmask As String = ""
        Dim arrtemp1(), arrtemp2() As String
        Dim blnipv6 As Boolean = False
        arrtemp1 = Split(cmndvalue, "/")
        If UBound(arrtemp1) > 0 Then
            arrtemp2 = Split(arrtemp1(1), " ")
            If UBound(arrtemp2) > 0 Then
                addressmask = validateipv6address(arrtemp1(0), arrtemp1(1))
            Else
                addressmask = validateipv6address1(arrtemp1(0), arrtemp1(1))
            End If
        End If
        ' Both parsers return the expanded address on success and an empty or unassigned string on
        ' failure. Here, that is reduced to a Boolean.
        If addressmask <> "" Then
            blnipv6 = True
        Else
            blnipv6 = False
        End If
        validate_ipv6addresses = blnipv6
    End Function
    ''' <summary>
    ''' Handles "address/length EUI-64" and accepts only length 64 with the keyword EUI-64 in any
    ''' case. The address must end with "::" and supply one to four leading groups. The result is
    ''' those groups padded to four hex digits and filled to four groups with zeros. When an outer
    ''' check fails, nothing is assigned and the caller sees it as invalid.
    ''' </summary>
    Private Function validateipv6address(ByVal strvalue As String, ByVal strvalue1 As String) As String
        Dim stripv6 As String = ""
        Dim strv3, strdecimal, stripv6_1, strtemp1 As String
        Dim intlength, intcntr, intcntr1, intlength1, intvalue1 As Integer
        Dim blnstr As Boolean = False
        Dim arrstr2(), arrstr1() As String
        strv3 = ""
        arrstr1 = Split(strvalue1, " ")
        If UBound(arrstr1) > 0 Then
            If IsNumeric(arrstr1(0)) Then
                intvalue1 = arrstr1(0)
                If UCase(arrstr1(1)) = "EUI-64" And intvalue1 = 64 Then
                    intlength = InStrRev(strvalue, "::")
                    If intlength > 0 Then
                        ' The last two characters are dropped on the assumption that the "::"
                        ' found above ends the string. For example, "2001:db8::" becomes
                        ' "2001:db8".
                        stripv6_1 = Mid(strvalue, 1, Len(strvalue) - 2)
                        arrstr2 = Split(stripv6_1, ":")
                        ' UBound 1 to 3 means two to four groups; a single group is handled by the
                        ' ElseIf branch below.
                        If UBound(arrstr2) > 0 And UBound(arrstr2) < 4 Then
                            intlength1 = Len(arrstr2(0))
                            strv3 = Microsoft.VisualBasic.Left(arrstr2(0), 1)
                            ' The first group must be exactly four characters long, and its first
                            ' character must match the class [2-9 a-e A-E].
                            blnstr = strv3 Like "[2-9 a-e A-E]"
                            If blnstr = True And intlength1 = 4 Then
                                For intcntr = 0 To UBound(arrstr2)
                                    strtemp1 = arrstr2(intcntr)
                                    intlength = Len(strtemp1)
                                    If intlength > 0 And intlength <= 4 Then
                                        ' Checks one character at a time by testing the leftmost
                                        ' character and then cutting it off. The first non-hex
                                        ' character ends the check with blnstr False.
                                        For intcntr1 = 1 To intlength
                                            strv3 = Microsoft.VisualBasic.Left(strtemp1, 1)
                                            blnstr = strv3 Like "[a-f 0-9 A-F]"
                                            If blnstr = False Then
                                                Exit For
                                            Else
                                                strtemp1 = Microsoft.VisualBasic.Right(strtemp1, Len(strtemp1) - 1)
                                            End If
                                        Next
                                    Else
                                        blnstr = False
                                        Exit For
                                    End If
                                    If blnstr = False Then
                                        Exit For
                                    End If
                                    ' The group is re-read because the check above consumed
                                    ' strtemp1. It is then padded with leading zeros to four
                                    ' digits and a colon is added; for example, "db8" becomes
                                    ' "0db8:".
                                    strtemp1 = arrstr2(intcntr)
                                    If Len(strtemp1) > 0 And Len(strtemp1) = 3 Then
                                        strtemp1 = "0" & strtemp1
                                        stripv6 = stripv6 & strtemp1 & ":"
                                    ElseIf Len(strtemp1) > 0 And Len(strtemp1) = 2 Then
                                        strtemp1 = "00" & strtemp1
                                        stripv6 = stripv6 & strtemp1 & ":"
                                    ElseIf Len(strtemp1) > 0 And Len(strtemp1) = 1 Then
                                        strtemp1 = "000" & strtemp1
                                        stripv6 = stripv6 & strtemp1 & ":"
                                    ElseIf Len(strtemp1) > 0 And Len(strtemp1) = 4 Then
                                        stripv6 = stripv6 & strtemp1 & ":"
                                    End If
                                Next
                            Else
                                blnstr = False
                            End If
                        ElseIf UBound(arrstr2) = 0 Then
                            intlength1 = Len(stripv6_1)
                            strv3 = Microsoft.VisualBasic.Left(stripv6_1, 1)
                            blnstr = strv3 Like "[2-9 a-e A-E]"
                            If blnstr = True And intlength1 = 4 Then
                                strtemp1 = stripv6_1
                                intlength = Len(strtemp1)
                                If intlength > 0 And intlength <= 4 Then
                                    For intcntr = 1 To intlength
                                        strv3 = Microsoft.VisualBasic.Left(strtemp1, 1)
                                        blnstr = strv3 Like "[a-f 0-9 A-F]"
                                        If blnstr = False Then
                                            Exit For
                                        Else
                                            strtemp1 = Microsoft.VisualBasic.Right(strtemp1, Len(strtemp1) - 1)
                                        End If
                                    Next
                                Else
                                    blnstr = False
                                End If
                                If Len(stripv6_1) > 0 And Len(stripv6_1) = 3 Then
                                    stripv6_1 = "0" & stripv6_1
                                    stripv6 = stripv6 & stripv6_1 & ":"""
                                ElseIf Len(stripv6_1) > 0 And Len(stripv6_1) = 2 Then
                                    stripv6_1 = "00" & stripv6_1
                                    stripv6 = stripv6 & stripv6_1 & ":"
                                ElseIf Len(stripv6_1) > 0 And Len(stripv6_1) = 1 Then
                                    stripv6_1 = "000" & stripv6_1
                                    stripv6 = stripv6 & stripv6_1 & ":"
                                ElseIf Len(stripv6_1) > 0 And Len(stripv6_1) = 4 Then
                                    stripv6 = stripv6 & stripv6_1 & ":"
                                End If
                            Else
                                blnstr = False
                            End If
                        Else
                            blnstr = False
                        End If
                        ' After the trailing colon is removed, the length shows how many groups
                        ' were built: 4 characters means one group, 9 means two, 14 means three
                        ' and 19 means four. Zero groups are added up to four, so "2001:0db8"
                        ' becomes "2001:0db8:0000:0000".
                        If blnstr = True Then
                            stripv6 = Microsoft.VisualBasic.Left(stripv6, Len(stripv6) - 1)
                            If Len(stripv6) > 0 And Len(stripv6) = 9 Then
                                stripv6 = stripv6 & ":0000:0000"
                            ElseIf Len(stripv6) > 0 And Len(stripv6) = 4 Then
                                stripv6 = stripv6 & ":0000:0000:0000"
                            ElseIf Len(stripv6) > 0 And Len(stripv6) = 14 Then
                                stripv6 = stripv6 & ":0000"
                            End If
                            validateipv6address = stripv6
                            strdecimal = stripv6
                        Else
                            stripv6 = ""
                            validateipv6address = stripv6
                        End If
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Handles "address/length" without EUI-64 and accepts prefix lengths from 64 through 127. An
    ''' address with one "::" is expanded to eight zero-padded groups; an address without "::" must
    ''' already have exactly eight groups. Any failure returns an empty string.
    ''' </summary>
    Private Function validateipv6address1(ByVal strv As Object, ByVal strv1 As String) As String
        Dim intlength, intcntr, intcntr1, intlength1 As Integer
        Dim intvalue1 As Integer = 0
        Dim blnstr As Boolean
        Dim strtemp, strtemp1, strtemp2, stripv6 As String
        Dim strtemp3, stripv68 As String
        Dim arrtemp(), arrtemp2() As String
        Dim strvalue As String
        Dim str1, stripv60, strvalue1 As String
        str1 = ""
        stripv60 = ""
        stripv68 = ""
        strvalue = strv
        ' Counts the "::" occurrences by repeatedly cutting the string after each one. intlength
        ' ends up as the position of the last occurrence within the remaining text; for a single
        ' "::" this is its position in the full address.
        Do While InStr(1, strvalue, "::") <> 0
            intlength = InStr(1, strvalue, "::", vbTextCompare)
            strvalue = Mid(strvalue, intlength + 2)
            intcntr1 = intcntr1 + 1
        Loop
        If IsNumeric(strv1) Then
            If strv1 >= 64 And strv1 < 128 Then
                ' The compressed path needs exactly one "::" at position 5 or later, so a
                ' four-character first group can precede it, and an address longer than six
                ' characters. Any other case falls to the eight-group check.
                If intlength > 4 And Len(strv) > 6 And intcntr1 = 1 Then
                    arrtemp2 = Split(strv, "::")
                    ' An empty part after "::" means the zeros run to the end, for example
                    ' "2001:db8::". Otherwise both halves are joined with a single colon so they
                    ' can be hex-checked together.
                    If arrtemp2(1) <> "" Then
                        strtemp3 = arrtemp2(0) & ":" & arrtemp2(1)
                    Else
                        strtemp3 = arrtemp2(0)
                    End If
                    arrtemp = Split(strtemp3, ":")
                    ' The joined halves may hold two to seven groups; eight or more would leave no
                    ' room for the zeros that "::" stands for.
                    If UBound(arrtemp) > 0 And UBound(arrtemp) <= 6 Then
                        blnstr = checkforipv6_hexenry(strtemp3)
                        If blnstr = True Then
                            stripv6 = insertzeros(arrtemp2(0))
                            If arrtemp2(1) <> "" Then
                                stripv60 = insertzeros(arrtemp2(1))
                            End If
                            If stripv60 <> "" Then
                                strvalue1 = stripv6 & ":" & stripv60
                            Else
                                strvalue1 = stripv6
                            End If
                            ' The padded length gives the group count: 9, 14, 19, 24, 29 and 34
                            ' characters are two to seven groups. Zero groups are chosen to make
                            ' eight in total. For example, "2001:db8::1" pads to "2001:0db8:0001",
                            ' which is 14 characters, so five zero groups are inserted.
                            If Len(strvalue1) = 9 Then
                                stripv68 = ":0000:0000:0000:0000:0000:0000:"
                            ElseIf Len(strvalue1) = 14 Then
                                stripv68 = ":0000:0000:0000:0000:0000:"
                            ElseIf Len(strvalue1) = 19 Then
                                stripv68 = ":0000:0000:0000:0000:"
                            ElseIf Len(strvalue1) = 24 Then
                                stripv68 = ":0000:0000:0000:"
                            ElseIf Len(strvalue1) = 34 Then
                                stripv68 = ":0000:"
                            ElseIf Len(strvalue1) = 29 Then
                                stripv68 = ":0000:0000:"
                            End If
                            If stripv60 <> "" Then
                                str1 = stripv6 & stripv68 & stripv60
                            Else
                                str1 = stripv6 & stripv68
                                ' With nothing after "::", the zero string ends in a colon, which
                                ' is trimmed here; "2001:db8::" becomes "2001:0db8" followed by
                                ' six ":0000" groups.
                                str1 = Microsoft.VisualBasic.Left(str1, Len(str1) - 1)
                            End If
                        Else
                            blnstr = False
                            str1 = ""
                        End If
                    Else
                        blnstr = False
                    End If
                Else
                    ' The uncompressed form must split into exactly eight groups. A second "::"
                    ' produces an empty group, which fails the one-to-four-character check.
                    arrtemp = Split(strv, ":")
                    If UBound(arrtemp) > 0 And UBound(arrtemp) = 7 Then
                        intlength1 = Len(arrtemp(0))
                        strtemp = Microsoft.VisualBasic.Left(arrtemp(0), 1)
                        blnstr = strtemp Like "[2-9 a-e A-E]"
                        ' This uses the same four-character, first-character rule on the first
                        ' group as the EUI-64 parser.
                        If blnstr = True And intlength1 = 4 Then
                            For intcntr = 0 To UBound(arrtemp)
                                strtemp = arrtemp(intcntr)
                                intlength = Len(strtemp)
                                If intlength > 0 And intlength <= 4 Then
                                    For intcntr1 = 1 To intlength
                                        strtemp2 = Microsoft.VisualBasic.Left(strtemp, 1)
                                        blnstr = strtemp2 Like "[a-f 0-9 A-F]"
                                        If blnstr = False Then
                                            Exit For
                                        Else
                                            strtemp = Microsoft.VisualBasic.Right(strtemp, Len(strtemp) - 1)
                                        End If
                                    Next
                                Else
                                    blnstr = False
                                    str1 = ""
                                    Exit For
                                End If
                                If blnstr = True Then
                                    strtemp = arrtemp(intcntr)
                                    If Len(strtemp) > 0 And Len(strtemp) = 3 Then
                                        strtemp = "0" & strtemp
                                        str1 = str1 & strtemp & ":"
                                    ElseIf Len(strtemp) > 0 And Len(strtemp) = 2 Then
                                        strtemp = "00" & strtemp
                                        str1 = str1 & strtemp & ":"
                                    ElseIf Len(strtemp) > 0 And Len(strtemp) = 1 Then
                                        strtemp = "000" & strtemp
                                        str1 = str1 & strtemp & ":"
                                    ElseIf Len(strtemp) > 0 And Len(strtemp) = 4 Then
                                        str1 = str1 & strtemp & ":"
                                    End If
                                Else
                                    str1 = ""
                                    Exit For
                                End If
                            Next
                            ' The trailing colon is removed only when every group passed;
                            ' otherwise str1 was already cleared to empty.
                            If str1 <> "" Then
                                str1 = Microsoft.VisualBasic.Left(str1, Len(str1) - 1)
                            End If
                        End If
                    Else
                        blnstr = False
                        str1 = ""
                    End If
                End If
            End If
        End If
        strtemp1 = str1
        validateipv6address1 = str1
    End Function
    ''' <summary>
    ''' Returns True when the colon-separated text has at least two groups, the first character
    ''' matches [2-9 a-e A-E], and every group is one to four hex characters long. Text without a
    ''' colon returns False, because blnstr keeps its default.
    ''' </summary>
    Private Function checkforipv6_hexenry(ByVal stripv As Object) As Boolean
        Dim intlength, intcntr, intcntr1 As Integer
        Dim strval, strval1 As String
        Dim arrstr1() As String
        Dim blnstr As Boolean
        arrstr1 = Split(stripv, ":")
        If UBound(arrstr1) > 0 Then
            strval = Microsoft.VisualBasic.Left(arrstr1(0), 1)
            ' Only the first character of the first group is tested against the narrower class;
            ' group length is checked by the callers.
            blnstr = strval Like "[2-9 a-e A-E]"
            If blnstr = True Then
                For intcntr = 0 To UBound(arrstr1)
                    strval = arrstr1(intcntr)
                    intlength = Len(strval)
                    If intlength > 0 And intlength <= 4 Then
                        For intcntr1 = 1 To intlength
                            strval1 = Microsoft.VisualBasic.Left(strval, 1)
                            blnstr = strval1 Like "[0-9 a-f A-F]"
                            If blnstr = False Then
                                Exit For
                            Else
                                strval = Microsoft.VisualBasic.Right(strval, Len(strval) - 1)
                            End If
                        Next
                    Else
                        blnstr = False
                        Exit For
                    End If
                    If blnstr = False Then
                        Exit For
                    End If
                Next
            Else
                blnstr = False
            End If
        End If
        If blnstr = True Then
            checkforipv6_hexenry = True
        Else
            checkforipv6_hexenry = False
        End If
    End Function
    ''' <summary>
    ''' Pads every colon-separated group to four digits; for example, "2001:db8" becomes
    ''' "2001:0db8". Empty groups and groups longer than four characters are dropped. The final
    ''' colon is trimmed off.
    ''' </summary>
    Private Function insertzeros(ByVal str1 As String) As String
        Dim scntr As Integer
        Dim str2, stripv6 As String
        Dim arrstr1() As String
        stripv6 = ""
        arrstr1 = Split(str1, ":")
        If UBound(arrstr1) > 0 Then
            For scntr = 0 To UBound(arrstr1)
                str2 = arrstr1(scntr)
                If Len(str2) > 0 And Len(str2) = 3 Then
                    str2 = "0" & str2
                    stripv6 = stripv6 & str2 & ":"
                ElseIf Len(str2) > 0 And Len(str2) = 2 Then
                    str2 = "00" & str2
                    stripv6 = stripv6 & str2 & ":"
                ElseIf Len(str2) > 0 And Len(str2) = 1 Then
                    str2 = "000" & str2
                    stripv6 = stripv6 & str2 & ":"
                ElseIf Len(str2) > 0 And Len(str2) = 4 Then
                    stripv6 = stripv6 & str2 & ":"
                End If
            Next
        Else
            ' Input without a colon is treated as a single group, so "1" becomes "0001".
            str2 = str1
            If Len(str2) > 0 And Len(str2) = 3 Then
                str2 = "0" & str2
                stripv6 = str2 & ":"
            ElseIf Len(str2) > 0 And Len(str2) = 2 Then
                str2 = "00" & str2
                stripv6 = str2 & ":"
            ElseIf Len(str2) > 0 And Len(str2) = 1 Then
                str2 = "000" & str2
                stripv6 = str2 & ":"
            ElseIf Len(str2) > 0 And Len(str2) = 4 Then
                stripv6 = str2 & ":"
            End If
        End If
        ' Every group that was kept added a colon, so removing one character strips only the
        ' separator after the last group.
        stripv6 = Microsoft.VisualBasic.Left(stripv6, Len(stripv6) - 1)
        insertzeros = stripv6
    End Function
    ''' <summary>
    ''' The list is cleared before being refilled, so entries from an earlier load are not repeated.
    ''' </summary>
    Private Sub frmipv6configuration_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cboselinterface.Items.Clear()
        fetch_interface()
    End Sub
    ''' <summary>
    ''' Lists the current device's interfaces: the device's index is looked up first, and then its
    ''' rows in the interface table named by riptbl are read.
    ''' </summary>
    Private Sub fetch_interface()
        Dim strvalue As String
        Dim intdindex As Integer
        intdindex = functoret_devindex()
        strvalue = ""
        ' riptbl names the table, and the index is concatenated into the SQL text. Rows are
        ' matched on the ref column.
        Dim cmdd As New OleDbCommand("select int_name from " & riptbl & " where ref=" & intdindex, con)
        Dim rdr As OleDbDataReader = cmdd.ExecuteReader
        Do While rdr.Read
            strvalue = rdr(0)
            ' Each name passes through functocheck_waninterfaces before it is listed;
            ' checktheinterface later reverses the "WAN slot" form when building commands.
            strvalue = functocheck_waninterfaces(strvalue)
            cboselinterface.Items.Add(strvalue)
        Loop
        rdr.Close()
        ' Removing and then adding moves a listed loopback0 to the end and guarantees that it
        ' appears even if the table has no such row. Remove takes out only the first matching
        ' entry.
        cboselinterface.Items.Remove("loopback0")
        cboselinterface.Items.Add("loopback0")
    End Sub
    ''' <summary>
    ''' Returns the first column of the first rdevtble row whose dev_name matches the current
    ''' device. If there is no match, it returns 0, Integer's default.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim intindex As Integer
        Dim cmd As New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        If rdr.HasRows = True Then
            rdr.Read()
            intindex = rdr(0)
        End If
        rdr.Close()
        functoret_devindex = intindex
    End Function
End Class
