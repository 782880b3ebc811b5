' Lets a user set one lab device's hostname, banner, local user password and MPLS settings,
' turning each form entry into a router configuration command line and recording which expected
' lab answers were met. Each command is put in the shared query_rec, with its mode prompt in
' prompt, and then handed to multicmdlevelcheck2, which takes no arguments, so both values must be
' set before every call. Answers are matched against LabGUI_CorAnswers rows for gintlabind and
' deviceused, and when every row for that device is marked, Lab_GUIAnswers gets labsuccess set.
' Load fills the form from the per-device columns of the table named in rvblestble, and fills the
' interface list from rdevtble and riptbl.
Imports System.Data.DataSet
Imports System.Data.OleDb
Public Class frmdevproperties
    ''' <summary>
    ''' Sends the hostname first and then the banner. An empty box skips its command, but an invalid
    ''' hostname clears the box and exits before the banner is looked at. Unlike butdevclose, no
    ''' answer check or close follows.
    ''' </summary>
    Private Sub butsave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butsave.Click
        '*************************This iseventhandler for the button butsave*************************************************
        '************************This eventhandler used to save the commands for the device*****************************************
        ifacetype = "nill"
        prompt = "(config)#"
        If txthostname.Text <> "" Then
            ' For "R1", "R" and "1" fall in the letter and digit ranges and the length 2 is within
            ' 40, so "hostname R1" is sent.
            If validate_hostname(txthostname.Text) = True Then
                query_rec = "hostname " & txthostname.Text
                multicmdlevelcheck2()
            Else
                MsgBox("Enter the valid hostname,minimum 40 characters", 0, "CYDEVEX")
                txthostname.Text = ""
                txthostname.Focus()
                Exit Sub
            End If
        End If
        If txtbanner.Text <> "" Then
            If validate_bannertext(txtbanner.Text) = False Then
                MsgBox("Enter valid banner text,maximum 255 characters allowed ", 0, "CYDEVEX")
                txtbanner.Text = ""
                txtbanner.Focus()
                Exit Sub
            Else
                Dim tmpbannervalue As String
                ' Text that already has a matching closing delimiter is sent as typed. Otherwise
                ' it is wrapped in "#", so "Welcome" becomes "banner motd #Welcome#" while
                ' "#Welcome#" is sent unchanged.
                If condfor_bannercommand(txtbanner.Text) = False Then
                    tmpbannervalue = "#" & txtbanner.Text & "#"
                Else
                    tmpbannervalue = txtbanner.Text
                End If

                query_rec = "banner motd " & tmpbannervalue
                multicmdlevelcheck2()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Compares the hostname and banner boxes with each expected answer for this lab and device.
    ''' Each match marks that row, then rechecks whether the device is now complete.
    ''' </summary>
    Private Sub checkfor_useranswers()
        '******************This procedure checks for the user answers for hostname and banner,if the answers match with the corans records then mark as yes to the user answers in the table LabGUI_CorAnswers********
        Dim tmpdevname, tmpcmndname, tmpcorans, tmpusans, tmpinput As String
        Dim tmpcmd As OleDbCommand
        Dim tmpcmd1 As OleDbCommand
        Dim tmpdbr1 As OleDbDataReader
        tmpinput = ""
        ' The flag is cleared up front, so it ends True only if update_labanswerstable flips
        ' labsuccess during this pass.
        gblnlabsuccess = False
        tmpcmd = New OleDbCommand("select * from LabGUI_CorAnswers where labind=? and devname=?", con)
        tmpcmd.Parameters.AddWithValue("@labind", gintlabind)
        tmpcmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        tmpdbr1 = tmpcmd.ExecuteReader
        Do While tmpdbr1.Read
            ' Columns are read by position: 1 is the device, 3 the expected answer and 5 the word
            ' that picks which box to compare.
            tmpdevname = tmpdbr1(1)
            tmpcmndname = tmpdbr1(2)
            tmpcorans = tmpdbr1(3)
            tmpusans = tmpdbr1(5)
            ' The query already filters on devname, so this test repeats that filter using VB
            ' string equality.
            If tmpdevname = deviceused Then
                If tmpusans = "hostname" Then
                    tmpinput = txthostname.Text
                ElseIf tmpusans = "banner" Then
                    tmpinput = txtbanner.Text
                End If
                ' The comparison ignores case, so "ROUTER1" typed for an expected "Router1" still
                ' counts as correct.
                If UCase(tmpinput) = UCase(tmpcorans) Then
                    tmpcmd1 = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", con)
                    tmpcmd1.Parameters.AddWithValue("@labind", gintlabind)
                    tmpcmd1.Parameters.AddWithValue("@devname", If(deviceused, ""))
                    tmpcmd1.Parameters.AddWithValue("@corans", If(tmpcorans, ""))
                    tmpcmd1.ExecuteNonQuery()
                    ' The completeness check runs after every single match, so labsuccess is set
                    ' as soon as the last row for the device is marked.
                    If checkfor_corans() = True Then update_labanswerstable()
                End If
            End If
        Loop
        tmpdbr1.Close()
    End Sub
    ''' <summary>
    ''' Returns True when the count of rows for this lab and device equals the count already marked
    ''' yes. For 3 rows with 2 marked the result is False, and after the third match it becomes 3 =
    ''' 3, True.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        '******************This procedure checks for the corans in the table for the device.if all the corans matches with userans for all the devices
        'then the function returns TRUE else FALSE.
        Dim tmpcmd As OleDbCommand
        Dim tmpdbr As OleDbDataReader
        Dim tmpnocorans As Integer
        Dim tmpnousans As Integer
        ' Both counts use the same labind and devname filters, so they cover exactly the same set
        ' of rows.
        tmpcmd = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=? and devname=?", con)
        tmpcmd.Parameters.AddWithValue("@labind", gintlabind)
        tmpcmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        tmpdbr = tmpcmd.ExecuteReader
        tmpdbr.Read()
        tmpnocorans = tmpdbr(0)
        tmpdbr.Close()
        tmpcmd = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=? and userans = yes and devname=?", con)
        tmpcmd.Parameters.AddWithValue("@labind", gintlabind)
        tmpcmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        tmpdbr = tmpcmd.ExecuteReader
        tmpdbr.Read()
        tmpnousans = tmpdbr(0)
        tmpdbr.Close()
        If tmpnocorans = tmpnousans Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
    ''' <summary>
    ''' Sets labsuccess for this lab and device only when it is not already set, and raises
    ''' gblnlabsuccess only in that case.
    ''' </summary>
    Private Sub update_labanswerstable()
        '******************This procedure update the labanswerstable with yes,if all the answers matches with corresponding answers for all the devices.
        Dim tmplabsuccess As Boolean
        Dim tmpcmd As OleDbCommand
        Dim tmpdbr As OleDbDataReader

        tmpcmd = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=? and devname=?", con)
        tmpcmd.Parameters.AddWithValue("@labind", gintlabind)
        tmpcmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        tmpdbr = tmpcmd.ExecuteReader
        ' With no matching row, tmplabsuccess keeps its Boolean default of False, so the update
        ' below still runs and gblnlabsuccess is still set True.
        If tmpdbr.HasRows Then
            tmpdbr.Read()
            tmplabsuccess = tmpdbr(0)
        End If
        tmpdbr.Close()

        ' When labsuccess was already yes, nothing is written and gblnlabsuccess keeps the False
        ' its caller gave it.
        If tmplabsuccess = False Then
            gblnlabsuccess = True
            tmpcmd = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=? and devname=?", con)
            tmpcmd.Parameters.AddWithValue("@labind", gintlabind)
            tmpcmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            tmpcmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Reads cmndvalue placed after "banner motd ". Words from the third on are
    ''' rejoined as the banner, and its first character is taken as the delimiter. True means that
    ''' character appears again later. For "banner motd #Hi#" the delimiter is "#", the rest is
    ''' "Hi#", and "#" is found at 3, so the result is True.
    ''' </summary>
    Private Function condfor_bannercommand(ByVal cmndvalue As String) As Boolean
        '***************This is function to delete xtrablanks and other delimeters which are surround with banner text which are entered by user********************
        '***********************This function returns true,if string includes a delimeter else returns false******************************
        Dim tmplen As Integer
        Dim tmppos As Integer
        Dim tmpeachword As String
        Dim tebannertext As String
        Dim strleft As String
        Dim tmparraytxt() As String
        tmpeachword = ""
        tebannertext = ""
        tmplen = Len(cmndvalue)
        ' Prefixing the command words makes index 2 the first word of the user's text. Split works
        ' on single spaces, so runs of spaces give empty words.
        tmparraytxt = Split("banner motd " & cmndvalue, " ")
        ' The two checks guard index 2, but the prefix always yields at least three elements, even
        ' for empty input: "banner", "motd" and "".
        If UBound(tmparraytxt) > 0 Then
            If UBound(tmparraytxt) > 1 Then
                tmpeachword = tmparraytxt(2)
            End If
        End If
        ' The delimiter is the first character of the first word. The loop below rejoins the
        ' remaining words with single spaces.
        strleft = Microsoft.VisualBasic.Left(tmpeachword, 1)
        For i = 3 To UBound(tmparraytxt)
            tmpeachword = tmpeachword & " " & tmparraytxt(i)
        Next
        ' Empty input leaves tmppos at 0, and so does a single character like "#" (the remainder
        ' is empty), so both return False.
        If tmpeachword <> "" Then
            tebannertext = Microsoft.VisualBasic.Right(tmpeachword, Len(tmpeachword) - 1)
            tmppos = InStr(tebannertext, strleft)
        End If
        ' For "Hi", the delimiter is "H" and the remainder "i" has no "H", so the result is False
        ' and the callers wrap the text in "#".
        condfor_bannercommand = False
        If tmppos <> 0 Then
            tebannertext = Microsoft.VisualBasic.Left(tebannertext, tmppos - 1)
            tebannertext = LTrim(tebannertext)
            tebannertext = RTrim(tebannertext)
            condfor_bannercommand = True
        End If
    End Function
    ''' <summary>
    ''' Accepts 1 to 40 characters, each an ASCII digit or letter. The same rule is reused for user
    ''' names and passwords.
    ''' </summary>
    Private Function validate_hostname(ByVal strhostname As String) As Boolean
        '*************************THIS IS THE FUNCTION TO VALIDATE THE HOSTNAME ENTERED BY THE USER BEFORE ENTERING COMMAND*******************
        '*************************This FUNCTION RETURN TRUE OR FALSE BASED ON THE INPUT CHARACTERS AN LENGTH OF THE STRING*****************
        Dim mystrlen As Integer
        Dim i As Integer
        Dim convint As Integer
        Dim validhostname As Boolean
        Dim tempstr As String
        Dim tempstr1 As String
        convint = 0
        ' The flag starts False and the loop never runs for an empty string, so "" is rejected.
        validhostname = False
        mystrlen = Len(strhostname)
        tempstr1 = strhostname
        For i = 1 To Len(strhostname)
            tempstr = Microsoft.VisualBasic.Left(tempstr1, 1)
            convint = Asc(tempstr)
            ' Asc ranges 48–57, 65–90 and 97–122 are the ASCII digits, uppercase letters and
            ' lowercase letters. The first character outside them ends the scan as invalid; "R-1"
            ' fails at "-".
            If convint >= 48 And convint <= 57 Or convint >= 65 And convint <= 90 Or convint >= 97 And convint <= 122 Then
                validhostname = True
            Else
                validhostname = False
                Exit For
            End If
            ' Drops the character just checked, so the Left call above always reads the next one.
            tempstr1 = Microsoft.VisualBasic.Right(tempstr1, Len(tempstr1) - 1)
        Next
        ' Length is tested only after the characters, so a 41-character all-letter name passes the
        ' loop but still returns False.
        If mystrlen <= 40 And validhostname = True Then
            validate_hostname = True
        Else
            validate_hostname = False
        End If
    End Function
    ''' <summary>
    ''' Only the length is checked, so any characters pass. An empty string also passes, but callers
    ''' only call this for non-empty text.
    ''' </summary>
    Private Function validate_bannertext(ByVal strbanner As String) As Boolean
        '*************************THIS IS THE FUNCTION TO VALIDATE BANNER NAME ENTERED BY THE USER BEFORE ENTERING COMMAND*******************
        '*************************This FUNCTION RETURN TRUE OR FALSE BASED ON THE INPUT CHARACTERS AN LENGTH OF THE STRING*****************
        Dim mystrlen As Integer
        validate_bannertext = False
        mystrlen = Len(strbanner)
        If mystrlen <= 255 Then
            validate_bannertext = True
        End If
    End Function

    ''' <summary>
    ''' Sends two user commands only after every check passes: a non-empty valid user name, a valid
    ''' new password, a confirmation, and a match between the two.
    ''' </summary>
    Private Sub butsavepass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butsavepass.Click
        '****************************This is a eventhandler to save the commands for secret password setup********************************
        ifacetype = "nill"
        prompt = "(config)#"
        ' An empty username is refused. User names and passwords go through
        ' the hostname rule of 1 to 40 letters or digits.
        If txtusername.Text <> "" Then
            If validate_hostname(txtusername.Text) = False Then
                MsgBox("Enter the valid hostname", 0, "CYDEVEX")
                txtusername.Text = ""
                txtusername.Focus()
                Exit Sub
            Else
                ' An empty new password is refused: with "Please enter the password" when the stored
                ' password reads "nill", else as an invalid password.
                If txtnewpassword.Text = "" And lblpassword.Text = "nill" Then
                    MsgBox("Please enter the password", 0, "CYDEVEX")
                    txtnewpassword.Focus()
                    Exit Sub
                ElseIf validate_hostname(txtnewpassword.Text) = False Then
                    MsgBox("Enter valid password")
                    txtnewpassword.Text = ""
                    txtnewpassword.Focus()
                    Exit Sub
                End If

                ' A non-empty password with an empty confirmation is caught here. Otherwise the
                ' confirmation itself must pass the hostname rule.
                If txtnewpassword.Text <> "" And txtconfirmpassword.Text = "" Then
                    MsgBox("Enter the confirm password", 0, "CYDEVEX")
                    txtconfirmpassword.Focus()
                    Exit Sub
                ElseIf validate_hostname(txtconfirmpassword.Text) = False Then
                    MsgBox("Enter valid password", 0, "CYDEVEX")
                    txtnewpassword.Text = ""
                    txtnewpassword.Focus()
                End If

                ' This final comparison is case-sensitive, so "Abc" and "abc" do not match and the
                ' handler stops.
                If txtconfirmpassword.Text <> txtnewpassword.Text Then
                    MsgBox("Newpassword and confirm password must be same", 0, "CYDEVEX")
                    txtconfirmpassword.Focus()
                    Exit Sub
                End If
            End If
        Else
            MsgBox("Enter the username", 0, "CYDEVEX")
            txtusername.Focus()
            Exit Sub
        End If

        ' Both lines use the same user name and new password. The second adds the privilege level
        ' from cboprevlevel, which Load sets to its first entry and whose text cannot be typed.
        query_rec = "username " & txtusername.Text & " password " & txtnewpassword.Text
        multicmdlevelcheck2()
        query_rec = "username " & txtusername.Text & " privilege " & cboprevlevel.Text & " secret " & txtnewpassword.Text
        multicmdlevelcheck2()
    End Sub
    ''' <summary>
    ''' Reads the 'user_pass' row of the variables table, where each device has its own column.
    ''' Returns that row's value in the column whose name equals deviceused, ignoring case.
    ''' </summary>
    Private Function fetch_password() As String
        '********************This is function to fetch the password from the rvblestable************************************
        Dim tmpcmd As OleDbDataAdapter
        Dim tmpdt As Data.DataTable
        Dim tmppassword As String
        tmpdt = New Data.DataTable
        tmppassword = ""
        tmpcmd = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'user_pass' ", con)
        tmpcmd.Fill(tmpdt)
        ' Only the first returned row is examined, because of the outer Exit For. No row or no
        ' matching column leaves the result "".
        For Each tmpDataRow As DataRow In tmpdt.Rows
            For Each tmpDC As DataColumn In tmpdt.Columns
                ' vbTextCompare makes the column lookup case-insensitive, so a column "R1" matches
                ' a deviceused of "r1".
                If StrComp(tmpDC.ColumnName, deviceused, vbTextCompare) = 0 Then
                    tmppassword = tmpDataRow(tmpDC)
                    Exit For
                End If
            Next
            Exit For
        Next
        tmpdt.Rows.Clear()
        fetch_password = tmppassword
    End Function
    ''' <summary>
    ''' Only a close with the UserClosing reason sets blnbutendis back to False. Other reasons, such
    ''' as application exit or Windows shutdown, leave it unchanged.
    ''' </summary>
    Private Sub frmdevproperties_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '*************************THIS IS use to enable the buttons of the ribbon once the form-close**********************
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub
    ''' <summary>
    ''' Fills the form before it is shown: privilege level, stored password label, interface list,
    ''' hostname and banner.
    ''' </summary>
    Private Sub frmdevproperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '******************This eventhandler used to show default values for the form and device***********************************
        Dim tmpbannername As String
        tmpbannername = ""
        ' Selecting index 0 means cboprevlevel always has text for the privilege command, since
        ' typing in it is blocked.
        cboprevlevel.SelectedIndex = 0
        ' lblpassword holds the stored value, and butsavepass compares it with "nill" to choose
        ' its empty-password message.
        lblpassword.Text = fetch_password()
        fill_interfacetypecombo()
        txthostname.Text = fetch_devicehostname()
        tmpbannername = fetch_bannername()
        ' A stored banner of "" or "Unassigned" leaves the banner box empty, so saving without
        ' typing sends no banner command.
        If tmpbannername <> "" And tmpbannername <> "Unassigned" Then
            txtbanner.Text = tmpbannername
        End If
    End Sub
    ''' <summary>
    ''' Same lookup as fetch_password, but for the 'hostname' row: the first row's value in the
    ''' column named like deviceused, or "" when none matches.
    ''' </summary>
    Private Function fetch_devicehostname() As String
        '**********************This is a function to fetch the device hostname from the rvblestable**************************************
        Dim tmpcmd As OleDbDataAdapter
        Dim tmpdt As Data.DataTable
        Dim tmphostname As String
        tmpdt = New Data.DataTable
        tmphostname = ""
        tmpcmd = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        tmpcmd.Fill(tmpdt)
        For Each tmpDataRow As DataRow In tmpdt.Rows
            For Each tmpDC As DataColumn In tmpdt.Columns
                If StrComp(tmpDC.ColumnName, deviceused, vbTextCompare) = 0 Then
                    tmphostname = tmpDataRow(tmpDC)
                    Exit For
                End If
            Next
            Exit For
        Next
        tmpdt.Rows.Clear()
        fetch_devicehostname = tmphostname
    End Function

    ''' <summary>
    ''' Same lookup for the 'banner' row. Load then hides the values "" and "Unassigned".
    ''' </summary>
    Private Function fetch_bannername() As String
        '************************This is a function to fetch the banner name from  the rvblestable*************************
        Dim tmpcmd As OleDbDataAdapter
        Dim tmpdt As Data.DataTable
        Dim tmpbnrtext As String
        tmpdt = New Data.DataTable
        tmpbnrtext = ""
        tmpcmd = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'banner' ", con)
        tmpcmd.Fill(tmpdt)
        For Each tmpDataRow As DataRow In tmpdt.Rows
            For Each tmpDC As DataColumn In tmpdt.Columns
                If StrComp(tmpDC.ColumnName, deviceused, vbTextCompare) = 0 Then
                    tmpbnrtext = tmpDataRow(tmpDC)
                    Exit For
                End If
            Next
            Exit For
        Next
        tmpdt.Rows.Clear()
        fetch_bannername = tmpbnrtext
    End Function
    ''' <summary>
    ''' Lists the device's interfaces, except loopbacks, in cboselinterface. MPLS commands can then
    ''' only name interfaces recorded for this device.
    ''' </summary>
    Private Sub fill_interfacetypecombo()
        '*****************************This procedure used to populate the combo cboselinterface*************************
        Dim tmpcmd As OleDbCommand
        Dim tmpdbr As OleDbDataReader
        Dim tmpdevice_num As Integer
        Dim tmpifacetype As String
        tmpifacetype = ""

        tmpcmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        tmpcmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        tmpdbr = tmpcmd.ExecuteReader
        ' Column 0 of the device row is its number. When no row matches, the number stays 0 and
        ' the next query looks for ref=0.
        If tmpdbr.HasRows Then
            tmpdbr.Read()
            tmpdevice_num = tmpdbr(0)
        End If
        tmpdbr.Close()
        cboselinterface.Items.Clear()
        ' The device number is an Integer, so only digits are concatenated into the SQL text.
        tmpcmd = New OleDbCommand("select * from " & riptbl & " where ref=" & (tmpdevice_num), con)
        tmpdbr = tmpcmd.ExecuteReader
        Do While tmpdbr.Read
            ' Column 2 holds the interface name, which goes through functocheck_waninterfaces
            ' before the loopback test.
            tmpifacetype = tmpdbr(2)
            tmpifacetype = functocheck_waninterfaces(tmpifacetype)
            ' The test ignores case, so "Loopback0" and "LOOPBACK1" are both left out.
            If InStr(UCase(tmpifacetype), "LOOPBACK") = 0 Then
                Me.cboselinterface.Items.Add(tmpifacetype)
            End If
        Loop
        tmpdbr.Close()
    End Sub
    ''' <summary>
    ''' Each ticked box sends its command and then checks the same text against the expected
    ''' answers. The interface box sends two commands, and the answer for it joins the interface and
    ''' "mpls ip" with "#".
    ''' </summary>
    Private Sub butsavempls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butsavempls.Click
        '********************This is the eventhandler used to save the mpls commands and mpls interface commands entered by the user********************************
        Dim tmpstrings() As String
        Dim tmppointpos As Integer
        Dim tmpinterfacetype, tmpchar1, tmpchar2, tmpchar3, tmpportnumber, tmpfinalslot As String

        ' The ip cef and LDP commands do not depend on the interface choice, so they are sent even
        ' when the interface check below exits for lack of a selection.
        If chkenipcef.Checked = True Then
            prompt = "(config)#"
            query_rec = "ip cef"
            multicmdlevelcheck2()
            Dim tmpipcefval As String
            tmpipcefval = "ip cef"
            checkfor_useranswers1(tmpipcefval)
        End If
        If chkenmplsprot.Checked Then
            prompt = "(config)#"
            query_rec = "mpls label protocol LDP"
            multicmdlevelcheck2()
            Dim tmpprotval As String
            tmpprotval = "mpls label protocol LDP"
            checkfor_useranswers1(tmpprotval)
        End If
        If chkenmplsip.Checked Then
            If cboselinterface.Text = "" Then
                MsgBox("Select an interface", 0, "CYDEVEX")
                cboselinterface.Focus()
                Exit Sub
            End If
            Dim tmpifaceval As String
            tmpifaceval = cboselinterface.Text
            prompt = "(config)#"
            ' A name containing "." gets "point-to-point" added to its interface command.
            tmppointpos = InStr(tmpifaceval, ".")
            If tmppointpos > 0 Then
                query_rec = "interface " & tmpifaceval & " point-to-point"
            Else
                tmpstrings = Split(tmpifaceval, "/")
                If UBound(tmpstrings) > 0 Then
                    ' A name with "WAN SLOT" and a "/" is rebuilt from the characters around the
                    ' slash. "Serial WAN Slot 1/23" gives tmpchar1 "1", tmpchar2 "2" and tmpchar3
                    ' "3", so the command is "interface 21/3". Only the first two parts of the
                    ' split are used.
                    If InStr(UCase(tmpifaceval), "WAN SLOT") > 0 Then
                        tmpinterfacetype = tmpstrings(0)
                        tmpchar1 = Microsoft.VisualBasic.Right(tmpinterfacetype, 1)
                        tmpportnumber = tmpstrings(1)
                        tmpchar2 = Microsoft.VisualBasic.Left(tmpportnumber, Len(tmpportnumber) - 1)
                        tmpchar3 = Microsoft.VisualBasic.Right(tmpportnumber, 1)
                        tmpfinalslot = tmpchar2 & tmpchar1 & "/" & tmpchar3
                        tmpifaceval = tmpfinalslot
                        query_rec = "interface " & tmpifaceval
                    Else
                        query_rec = "interface " & tmpifaceval
                    End If
                Else
                    query_rec = "interface " & tmpifaceval
                End If
            End If
            multicmdlevelcheck2()
            ' The interface command must be sent first and the prompt switched to interface mode,
            ' so that "mpls ip" is issued inside that interface.
            prompt = "(config-if)#"
            query_rec = "mpls ip"
            multicmdlevelcheck2()
            Dim tmpipval As String
            ' The rebuilt WAN slot value is what gets checked, so for the example above the answer
            ' looked up is "21/3#mpls ip".
            tmpipval = tmpifaceval & "#mpls ip"
            checkfor_useranswers1(tmpipval)
        End If
    End Sub
    ''' <summary>
    ''' Works like checkfor_useranswers but compares a supplied command text with every expected
    ''' answer, ignoring case; column 5 is read but not used.
    ''' </summary>
    Private Sub checkfor_useranswers1(ByVal tmpuservalue As String)
        '***********This procedure checks whether the user answers for mpls exists in correct answers table***************
        gblnlabsuccess = False
        Dim tmpdevname, tmpcmndname, tmpcorans, tmpusans As String
        Dim tmpcmd As OleDbCommand
        Dim tmpcmd1 As OleDbCommand
        Dim tmpdbr1 As OleDbDataReader
        tmpcmd = New OleDbCommand("select * from LabGUI_CorAnswers where labind=? and devname=?", con)
        tmpcmd.Parameters.AddWithValue("@labind", gintlabind)
        tmpcmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        tmpdbr1 = tmpcmd.ExecuteReader
        Do While tmpdbr1.Read
            tmpdevname = tmpdbr1(1)
            tmpcmndname = tmpdbr1(2)
            tmpcorans = tmpdbr1(3)
            tmpusans = tmpdbr1(5)
            If tmpdevname = deviceused Then
                ' Several rows with the same expected answer are all marked by the one update,
                ' because it filters on corans.
                If UCase(tmpuservalue) = UCase(tmpcorans) Then
                    tmpcmd1 = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", con)
                    tmpcmd1.Parameters.AddWithValue("@labind", gintlabind)
                    tmpcmd1.Parameters.AddWithValue("@devname", If(deviceused, ""))
                    tmpcmd1.Parameters.AddWithValue("@corans", If(tmpcorans, ""))
                    tmpcmd1.ExecuteNonQuery()
                    If checkfor_corans() = True Then update_labanswerstable()
                End If
            End If
        Loop
        tmpdbr1.Close()
    End Sub
    ''' <summary>
    ''' Sends the same MPLS commands as butsavempls, without checking answers, then closes the form.
    ''' A ticked interface box with no interface chosen exits before the close.
    ''' </summary>
    Private Sub butclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butclose.Click
        '**************************This is the eventhandler to close the form********************************************
        If chkenipcef.Checked = True Then
            prompt = "(config)#"
            query_rec = "ip cef"
            multicmdlevelcheck2()
        End If
        If chkenmplsprot.Checked Then
            prompt = "(config)#"
            query_rec = "mpls label protocol LDP"
            multicmdlevelcheck2()
        End If
        ' The interface check here comes after any ip cef or LDP commands were sent, so those go
        ' out even when the close is refused.
        If chkenmplsip.Checked Then
            If cboselinterface.Text = "" Then
                MsgBox("Select an interface", 0, "CYDEVEX")
                cboselinterface.Focus()
                Exit Sub
            End If
            Dim tmppointpos As Integer
            Dim tmpstrings() As String
            Dim tmpinterfacetype, tmpchar1, tmpchar2, tmpchar3, tmpportnumber, tmpfinalslot As String
            Dim tmpifaceval As String
            tmpifaceval = cboselinterface.Text
            prompt = "(config)#"
            tmppointpos = InStr(tmpifaceval, ".")
            If tmppointpos > 0 Then
                query_rec = "interface " & tmpifaceval & " point-to-point"
            Else
                tmpstrings = Split(tmpifaceval, "/")
                If UBound(tmpstrings) > 0 Then
                    If InStr(UCase(tmpifaceval), "WAN SLOT") > 0 Then
                        tmpinterfacetype = tmpstrings(0)
                        tmpchar1 = Microsoft.VisualBasic.Right(tmpinterfacetype, 1)
                        tmpportnumber = tmpstrings(1)
                        tmpchar2 = Microsoft.VisualBasic.Left(tmpportnumber, Len(tmpportnumber) - 1)
                        tmpchar3 = Microsoft.VisualBasic.Right(tmpportnumber, 1)
                        tmpfinalslot = tmpchar2 & tmpchar1 & "/" & tmpchar3
                        tmpifaceval = tmpfinalslot
                        query_rec = "interface " & tmpifaceval
                    Else
                        query_rec = "interface " & tmpifaceval
                    End If
                Else
                    query_rec = "interface " & tmpifaceval
                End If
            End If
            multicmdlevelcheck2()
            prompt = "(config-if)#"
            query_rec = "mpls ip"
            multicmdlevelcheck2()
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Sends the hostname and banner commands like butsave, then checks answers, then closes.
    ''' Invalid input exits before the answer check and before the form closes.
    ''' </summary>
    Private Sub butdevclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butdevclose.Click
        '***********************This is a eventhandler for close button in the device tabpage*****************************
        ifacetype = "nill"
        prompt = "(config)#"
        If txthostname.Text <> "" Then
            If validate_hostname(txthostname.Text) = True Then
                query_rec = "hostname " & txthostname.Text
                multicmdlevelcheck2()
            Else
                MsgBox("Enter the valid hostname,minimum 40 characters", 0, "CYDEVEX")
                txthostname.Text = ""
                txthostname.Focus()
                Exit Sub
            End If
        End If
        If txtbanner.Text <> "" Then
            If validate_bannertext(txtbanner.Text) = False Then
                MsgBox("Enter valid banner text", 0, "CYDEVEX")
                txtbanner.Text = ""
                txtbanner.Focus()
                Exit Sub
            Else
                ' The banner gets the same "#" wrapping that Save applies when no closing delimiter is found.
                query_rec = "banner motd " & If(condfor_bannercommand(txtbanner.Text), txtbanner.Text, "#" & txtbanner.Text & "#")
                multicmdlevelcheck2()
            End If
        End If
        ' The answer check reads the text boxes directly, so a hostname or banner left empty is
        ' still compared, as "".
        checkfor_useranswers()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Closes without sending any command, so unsaved text box values are dropped.
    ''' </summary>
    Private Sub butdevcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butdevcancel.Click
        '***************************This is a eventhandler to close the form*****************************************
        Me.Close()
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        '****************************************This is a eventhandler to close the form************************************************
        Me.Close()
    End Sub

    Private Sub butcancel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel1.Click
        '******************************This is a eventhandler to close the form*******************************************************
        Me.Close()
    End Sub

    Private Sub butclose1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butclose1.Click
        '*******************************This is a eventhandler to close the form*****************************************************
        Me.Close()
    End Sub

    ''' <summary>
    ''' Every key press is discarded, so the privilege level can change only by picking a list item.
    ''' </summary>
    Private Sub cboprevlevel_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboprevlevel.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Typed text is discarded, so the interface can change only by picking one of the names that
    ''' fill_interfacetypecombo loaded.
    ''' </summary>
    Private Sub cboselinterface_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboselinterface.KeyPress
        e.Handled = True
    End Sub
End Class
