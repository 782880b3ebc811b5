' Lists the access-list rules stored for the current device (deviceused) and launches the add,
' edit and associate windows for them. disp_routeracclistdet rebuilds lstruleentry from the
' standard, extended and named tables, then fills the type combo and number/name box from the
' first entry. The shared flag blnbutendis is raised when a child window opens. While it is set,
' Activated leaves the buttons disabled and FormClosing refuses a user close. Activated reloads
' the list each time focus returns, so rows saved by a child window appear. OK and Cancel first
' grade the listed rules against LabGUI_CorAnswers, then close.
Imports System.Data.OleDb
Public Class frmaclrule

    Private Sub butassociate_Click(sender As Object, e As EventArgs) Handles butassociate.Click
        ' Raising the shared flag stops Activated from re-enabling these buttons and makes
        ' FormClosing cancel a user close while the associate window is open.
        blnbutendis = True
        butadd.Enabled = False
        butedit.Enabled = False
        butdelete.Enabled = False
        butassociate.Enabled = False
        butok.Enabled = False
        butcancel.Enabled = False
        Dim accsslst As String
        accsslst = txtaclnumname.Text
        ' The associate window receives the raw text of the number/name box. Unlike Add, nothing
        ' validates it first.
        Dim frmaclassoc As New frmaclassociateinterface(accsslst)
        frmaclassoc.Show()
    End Sub

    Private Sub butadd_Click(sender As Object, e As EventArgs) Handles butadd.Click
        Dim acltype As String
        Dim divtype As String = ""
        ' Each recognised ACL type overwrites this value. If the combo holds other non-empty text,
        ' nothing is validated and the child form receives "'#" plus the box text.
        divtype = "'"
        If cboacltype.Text = "" Then
            MsgBox("select the ACL type from drop down", , "CYDEVEX")
            Exit Sub
        Else
            acltype = cboacltype.Text
            If acltype = "Standard Rule" Then
                divtype = "st"
                If txtaclnumname.Text <> "" Then
                    ' The key "anumg" makes condfor_accnum accept 1–99. "anum1g" below selects
                    ' 100–199.
                    If Not condfor_accnum(txtaclnumname.Text, "anumg") Then
                        MsgBox("Enter valid input , standard access-list number between 1-99", , "CYDEVEX")
                        ' Invalid input is cleared and focus is returned so the user can retype
                        ' it. No child form is opened.
                        txtaclnumname.Text = ""
                        txtaclnumname.Focus()
                        Exit Sub
                    End If
                Else
                    MsgBox("Select the standard access-list number", , "CYDEVEX")
                    Exit Sub
                End If
            ElseIf acltype = "Extended Rule" Then
                divtype = "ext"
                If txtaclnumname.Text <> "" Then
                    If Not condfor_accnum(txtaclnumname.Text, "anum1g") Then
                        MsgBox("Enter valid input , Extended access-list number between 100-199", , "CYDEVEX")
                        txtaclnumname.Text = ""
                        txtaclnumname.Focus()
                        Exit Sub
                    End If
                Else
                    MsgBox("Select the Extended access-list number", , "CYDEVEX")
                    Exit Sub
                End If
            ElseIf acltype = "Named Acl Rule" Then
                divtype = "nam"
                If txtaclnumname.Text <> "" Then
                    ' Names are limited to ASCII letters, at most 40 characters. Digits, hyphens
                    ' and underscores all fail.
                    If Not condfor_namedacclist(txtaclnumname.Text) Then
                        MsgBox("Enter valid name , only 40 characters allowed", , "CYDEVEX")
                        txtaclnumname.Text = ""
                        txtaclnumname.Focus()
                        Exit Sub
                    End If
                Else
                    MsgBox("Select the Named access-list name", , "CYDEVEX")
                    Exit Sub
                End If
            End If
        End If

        blnbutendis = True
        butadd.Enabled = False
        butedit.Enabled = False
        butdelete.Enabled = False
        butassociate.Enabled = False
        butok.Enabled = False
        butcancel.Enabled = False

        ' The child form gets the type and the identifier in one string. For example, Extended
        ' Rule with "101" becomes "ext#101", and Named Acl Rule with "inbound" becomes
        ' "nam#inbound".
        divtype = divtype + "#" + txtaclnumname.Text
        
        ' "a" opens the entry form in add mode. butedit passes "e" with the same kind of type
        ' string.
        Dim acladd As New frmaddaclruleentry(divtype, "a")
        acladd.Show()
    End Sub
    ''' <summary>
    ''' Checks one character per pass: it reads the leftmost character, then cuts it off. The loop
    ''' stops at the first non-letter. For example, "Web" passes, while "web-in" stops at "-" and
    ''' returns False. An empty string never enters the loop, so blnval stays False and the result
    ''' is False.
    ''' </summary>
    Private Function condfor_namedacclist(ByVal cmndvalue As String) As Boolean
        Dim strchar, strtmpchar As Char
        Dim blnval As Boolean
        Dim intasciival, lenvalue As Integer
        lenvalue = Len(cmndvalue)

        For i As Integer = 1 To Len(cmndvalue)
            strchar = Strings.Left(cmndvalue, 1)
            intasciival = Asc(strchar)
            ' 65–90 and 97–122 are the ASCII codes of A–Z and a–z.
            If ((intasciival >= 65 And intasciival <= 90) Or (intasciival >= 97 And intasciival <= 122)) Then
                blnval = True
            Else
                blnval = False
                Exit For

            End If
            cmndvalue = Strings.Right(cmndvalue, Len(cmndvalue) - 1)
        Next
        condfor_namedacclist = False
        ' The length was taken before the loop shortened cmndvalue. This way the 40-character
        ' limit applies to the whole input.
        If lenvalue <= 40 And blnval = True Then
            condfor_namedacclist = True
        End If
    End Function
    ''' <summary>
    ''' The numeric check runs first, so the string-to-number comparisons below only see digit
    ''' strings. For example, "150" with "anum1g" returns True, but with "anumg" it falls through.
    ''' Any key other than the two shown, or any out-of-range number, leaves the default False.
    ''' </summary>
    Private Function condfor_accnum(ByVal cmndvalue As String, ByVal strtmpval As String) As Boolean
        If condtocheck_numeric(cmndvalue) Then
            If strtmpval = "anumg" Then
                ' cmndvalue is a String compared with numbers, so it relies on implicit
                ' conversion. This is safe here only because condtocheck_numeric has already
                ' accepted it.
                If cmndvalue >= 1 And cmndvalue <= 99 Then
                    condfor_accnum = True
                End If
            ElseIf strtmpval = "anum1g" Then
                If cmndvalue >= 100 And cmndvalue <= 199 Then
                    condfor_accnum = True
                End If
            End If
        Else
            condfor_accnum = False

        End If
    End Function
    ''' <summary>
    ''' Returns True only if every character is a digit 0–9 (codes 48–57). For example, "12a" stops
    ''' at "a" and returns False. An empty string skips the loop and returns False.
    ''' </summary>
    Private Function condtocheck_numeric(ByVal cmdval As String) As Boolean
        Dim strtmpchar As Char
        Dim blnval As Boolean = False
        Dim intasciival As Integer
        For i As Integer = 1 To Len(cmdval)
            strtmpchar = Strings.Left(cmdval, 1)
            intasciival = Asc(strtmpchar)
            If (intasciival >= 48 And intasciival <= 57) Then
                blnval = True
            Else
                blnval = False
                Exit For
            End If
            cmdval = Strings.Right(cmdval, Len(cmdval) - 1)


        Next
        condtocheck_numeric = blnval
    End Function

    ''' <summary>
    ''' Builds the same "type#identifier" string as Add but does not validate the box. An empty
    ''' combo exits without any message.
    ''' </summary>
    Private Sub butedit_Click(sender As Object, e As EventArgs) Handles butedit.Click
        Dim acltype As String
        Dim divtype As String = ""
        If cboacltype.Text = "" Then
            Exit Sub
        Else
            acltype = cboacltype.Text
            If acltype = "Standard Rule" Then
                divtype = "st" + "#" + txtaclnumname.Text
            ElseIf acltype = "Extended Rule" Then
                divtype = "ext" + "#" + txtaclnumname.Text
            ElseIf acltype = "Named Acl Rule" Then
                divtype = "nam" + "#" + txtaclnumname.Text
            End If
           
        End If


        ' The entry form receives the selected rule text through the shared query_rec1, not as an
        ' argument. Load resets query_rec1 to empty.
        If lstruleentry.SelectedItem <> "" Then
            Dim selaclrul As String
            selaclrul = lstruleentry.SelectedItem
            query_rec1 = selaclrul


            blnbutendis = True
            butadd.Enabled = False
            butedit.Enabled = False
            butdelete.Enabled = False
            butassociate.Enabled = False
            butok.Enabled = False
            butcancel.Enabled = False

            Dim acladd As New frmaddaclruleentry(divtype, "e")
            acladd.Show()
        Else
            MsgBox("select item from the list box for editing", , "CYDEVEX")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Activated fires whenever the form regains focus, including when a child window closes.
    ''' Rebuilding the list here keeps it in step with the database after an add, edit or associate.
    ''' </summary>
    Private Sub frmaclrule_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If Not blnbutendis Then
            butadd.Enabled = True
            butedit.Enabled = True
            butdelete.Enabled = True
            butassociate.Enabled = True
            butok.Enabled = True
            butcancel.Enabled = True
        End If

        lstruleentry.Items.Clear()
        disp_routeracclistdet()
    End Sub

    Private Sub frmaclrule_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim cancel As Boolean = e.Cancel
        Dim reason As CloseReason = e.CloseReason
        ' Me.Close from OK or Cancel also reports UserClosing. Those paths therefore open the
        ' additional-task window too, as long as no child window has raised the flag.
        If reason = CloseReason.UserClosing Then
            If Not blnbutendis Then
                Dim fraddContask As New frmadditionaltask("acl")
                fraddContask.Show()
                cancel = False
            Else
                ' While the flag is set, the form refuses to close. Only e.Cancel affects the
                ' close; the local cancel variable does not.
                cancel = True
                e.Cancel = cancel
                Exit Sub
            End If
        End If
    End Sub

    Private Sub frmaclrule_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lstruleentry.Items.Clear()
        disp_routeracclistdet()
        query_rec1 = ""
    End Sub

    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        ' Grading must run before Close, because it reads the rules currently shown in
        ' lstruleentry.
        checkfor_userans()
        Me.Close()
    End Sub

    Private Sub butok_Click(sender As Object, e As EventArgs) Handles butok.Click
        checkfor_userans()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Grades the shown rules against the expected answers for lab gintlabind and the current
    ''' device. In each answer row, column 1 is the device name and column 3 is the expected
    ''' command. A list entry matching column 3 case-insensitively marks that answer as given. After
    ''' every mark, checkfor_corans tests whether the device is now complete.
    ''' </summary>
    Private Sub checkfor_userans()
        gblnlabsuccess = False
        ' The lab index is concatenated into the SQL, while the device name is a parameter. OLE DB
        ' binds "?" placeholders by position, not by name.
        Dim cmd As OleDbCommand = New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim dr2 As OleDbDataReader
        Dim dr3 As OleDbDataReader
        dr2 = cmd.ExecuteReader
        Dim intsegno As Integer
        Dim strlcmndname As String = ""
        Dim strtmpans As String = ""
        Dim struserans As String = ""
        Dim stradddet As String = ""
        ' A Boolean is stored in an Integer, so False becomes 0 and True becomes -1. The If below
        ' still treats any non-zero value as true.
        Dim chckcorres_val As Integer = False
        While dr2.Read
            strlcmndname = dr2.Item(1)
            struserans = dr2.Item(2)
            strtmpans = dr2.Item(3)
            stradddet = dr2.Item(5)
            If strlcmndname = deviceused Then
                If lstruleentry.Items.Count > 0 Then
                    For j As Integer = 0 To lstruleentry.Items.Count - 1
                        Dim lstboxval As String = lstruleentry.Items(j)
                        If UCase(lstboxval) = UCase(strtmpans) Then
                            ' The parameters must be added in placeholder order: first the device
                            ' name, then the expected answer.
                            Dim cmnd1 As OleDbCommand = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                            cmnd1.Parameters.AddWithValue("?", If(deviceused, ""))
                            cmnd1.Parameters.AddWithValue("?", If(strtmpans, ""))
                            cmnd1.ExecuteNonQuery()
                            chckcorres_val = checkfor_corans()
                            If chckcorres_val Then
                                update_labanswerstable()
                            End If
                        End If
                    Next

                End If

            End If


        End While
        dr2.Close()
    End Sub
    ''' <summary>
    ''' Marks the device's lab as passed in Lab_GUIAnswers, but only once. gblnlabsuccess becomes
    ''' True only on the call that switches labsuccess from false to yes. If no row exists,
    ''' blnlabsuccess stays False, and the update then matches no rows.
    ''' </summary>
    Private Sub update_labanswerstable()
        '--if lab is completed fully then lab_guianswers table update
        Dim blnlabsuccess As Boolean
        Dim cmdupd1 As OleDbCommand
        Dim cmdupd2 As OleDbDataReader
        cmdupd1 = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        cmdupd1.Parameters.AddWithValue("?", If(deviceused, ""))
        cmdupd2 = cmdupd1.ExecuteReader
        If cmdupd2.HasRows Then
            cmdupd2.Read()
            blnlabsuccess = cmdupd2.Item(0)
        End If
        cmdupd2.Close()
        If blnlabsuccess = False Then
            gblnlabsuccess = True
            cmdupd1 = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            cmdupd1.Parameters.AddWithValue("?", If(deviceused, ""))
            cmdupd1.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' The device is complete when the count of all answer rows equals the count of rows with
    ''' userans = yes. For example, with 3 rows and 2 marked, the result is False. It is called only
    ''' right after a row is marked, so the total is at least one.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim chkcount1, chkcount2 As Integer
        Dim cmdupd As OleDbCommand = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmdupd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim drupd As OleDbDataReader = cmdupd.ExecuteReader
        drupd.Read()
        chkcount1 = drupd.Item(0)
        drupd.Close()
        cmdupd = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        cmdupd.Parameters.AddWithValue("?", If(deviceused, ""))
        drupd = cmdupd.ExecuteReader
        drupd.Read()
        chkcount2 = drupd.Item(0)
        drupd.Close()
        If chkcount1 = chkcount2 Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
''' <summary>
''' Looks up the device number by name in the table named by rdevtble. If no row is found, dev_id
''' stays 0. The standard rules are then added, followed by the extended and named rules.
''' display_accesslistnumber runs last because it reads the first list entry.
''' </summary>
Private Sub disp_routeracclistdet()
    Dim aclnumbr As Integer
    Dim aclnamed, aclpermit As String
    Dim dev_id As Integer
    Dim permitdeny As Boolean

    Dim cmd As OleDbCommand = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
    cmd.Parameters.AddWithValue("?", If(deviceused, ""))
    Dim dr As OleDbDataReader = cmd.ExecuteReader
    If dr.HasRows Then
        dr.Read()
        dev_id = dr.Item(0)
    End If
    dr.Close()

        ' Columns of access_list used here: 0 is the list number, 1 is the address, 2 is the
        ' wildcard, and 3 is a flag where True means deny.
        cmd = New OleDbCommand("SELECT * FROM access_list where ref_devce = " & dev_id, con)
        Dim next_host As String

    dr = cmd.ExecuteReader
    While dr.Read
        aclnumbr = dr.Item(0)
        aclnamed = dr.Item(1)
        next_host = dr.Item(2)
        permitdeny = dr.Item(3)
        Dim tmpval As String
            If permitdeny Then
                tmpval = "deny"
            Else
                tmpval = "permit"
            End If
            If aclnamed = "0.0.0.0" And next_host = "255.255.255.255" Then
                lstruleentry.Items.Add("access-list " & aclnumbr & " " & tmpval & " " & "any")
            ElseIf next_host <> "0.0.0.0" Then
                lstruleentry.Items.Add("access-list " & aclnumbr & " " & tmpval & " " & aclnamed & " " & next_host)
            Else
                lstruleentry.Items.Add("access-list " & aclnumbr & " " & tmpval & " " & aclnamed)
            End If
        End While
    dr.Close()
        fetchextendedacclistdet(dev_id)
        fetchnamedacclistdet(dev_id)
        display_accesslistnumber()
End Sub
    ''' <summary>
    ''' Sets the combo and number/name box from the first list entry. For a numbered entry it uses
    ''' the second word. For an entry beginning with deny or permit, it uses the first column of the
    ''' device's first Namd_Aclist row.
    ''' </summary>
    Private Sub display_accesslistnumber()

        Dim tempval As String = ""
        Dim namedacllist As String = ""
        Dim acllistnumber As String = ""
        Dim dev_id As Integer
        Dim stlistarr() As String
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            dev_id = dr.Item(0)
        End If
        dr.Close()

        If lstruleentry.Items.Count > 0 Then
            tempval = lstruleentry.Items.Item(0).ToString
        End If
        ' On an empty list, tempval is "". Split then yields a single empty element, neither
        ' branch matches, and the controls are left unchanged.
        stlistarr = Split(tempval, " ")
        If stlistarr(0) = "access-list" Then
            txtaclnumname.Text = stlistarr(1)
            acllistnumber = txtaclnumname.Text
            ' The number is compared as text converted to a number. For example, "101" selects
            ' Extended Rule. A value outside 1–199 leaves the combo as it was.
            If acllistnumber >= 1 And acllistnumber <= 99 Then
                cboacltype.Text = "Standard Rule"
            ElseIf acllistnumber >= 100 And acllistnumber <= 199 Then
                cboacltype.Text = "Extended Rule"
            End If
        ElseIf stlistarr(0) = "deny" Or stlistarr(0) = "permit" Then
            cmd = New OleDbCommand("select * from Namd_Aclist where ref_dev =" & dev_id, con)
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                namedacllist = dr.Item(0)
            End If
            dr.Close()
            txtaclnumname.Text = namedacllist
            cboacltype.Text = "Named Acl Rule"
        End If
    End Sub

    ''' <summary>
    ''' Extended rows use these columns: 0 is the number, 1 and 2 are the permit and deny flags, and
    ''' 3 is the protocol. Columns 4 and 5 are the source address and wildcard, 8 and 9 are the
    ''' destination address and wildcard, 10 is the port operator, and 11 is the port. When column
    ''' 10 is "UA", no operator or port is appended.
    ''' </summary>
    Private Sub fetchextendedacclistdet(dev_id As Integer)
        Dim extaclnumber As Integer
        Dim exttmpval As String = ""
        Dim tempval As String = ""
        Dim permitval As Boolean
        Dim denyval As Boolean
        Dim next_host, next_host_const, extcondval As String
        Dim extport As Integer
        Dim tempstr As String = ""
        Dim cmd As OleDbCommand = New OleDbCommand("select * from Ext_Aclist where ref_device = " & dev_id, con)

        Dim dr As OleDbDataReader = cmd.ExecuteReader
        While dr.Read
            extaclnumber = dr.Item(0)
            permitval = dr.Item(1)
            denyval = dr.Item(2)
            Dim ext_prota As String = dr.Item(3)
            Dim next_hostsrc As String = dr.Item(4)
            Dim next_hostsrc_constr As String = dr.Item(5)
            next_host = dr.Item(6)
            extport = dr.Item(7)
            tempstr = dr.Item(8)
            next_host_const = dr.Item(9)
            extcondval = dr.Item(10)
            Dim extport1 As Integer = dr.Item(11)
            ' Permit is tested before deny, so a row with both flags set is shown as permit.
            If permitval = True Then
                exttmpval = "permit"
            ElseIf denyval = True Then
                exttmpval = "deny"
            End If
            ' The branches are: both ends any; source any to a single destination host; a single
            ' source host to any; a source network to any. Everything else prints the destination
            ' address and wildcard exactly as stored.
            If next_hostsrc = "0.0.0.0" And next_hostsrc_constr = "255.255.255.255" And tempstr = "0.0.0.0" And next_host_const = "255.255.255.255" Then
                tempval = "access-list " & extaclnumber & " " & exttmpval & " " & ext_prota & " " & "any" & " " & "any"
                If extcondval <> "UA" Then
                    tempval = tempval & " " & extcondval & " " & extport1
                End If
                lstruleentry.Items.Add(tempval)
            ElseIf next_hostsrc = "0.0.0.0" And next_hostsrc_constr = "255.255.255.255" And next_host_const = "0.0.0.0" Then
                If extcondval <> "UA" Then
                    tempval = "access-list " & extaclnumber & " " & exttmpval & " " & ext_prota & " " & "any" & " " & "host " & tempstr & " " & extcondval & " " & extport1
                    lstruleentry.Items.Add(tempval)
                ElseIf extcondval = "UA" Then
                    tempval = "access-list " & extaclnumber & " " & exttmpval & " " & ext_prota & " " & "any" & " " & "host " & tempstr
                    lstruleentry.Items.Add(tempval)
                End If

            ElseIf tempstr = "0.0.0.0" And next_host_const = "255.255.255.255" And next_hostsrc_constr = "0.0.0.0" Then
                If extcondval <> "UA" Then
                    tempval = "access-list " & extaclnumber & " " & exttmpval & " " & ext_prota & " " & "host " & next_hostsrc & " " & "any " & extcondval & " " & extport1
                    lstruleentry.Items.Add(tempval)
                ElseIf extcondval = "UA" And next_hostsrc_constr = "0.0.0.0" Then
                    tempval = "access-list " & extaclnumber & " " & exttmpval & " " & ext_prota & " " & "host " & next_hostsrc & " " & "any"
                    lstruleentry.Items.Add(tempval)
                End If

            ElseIf tempstr = "0.0.0.0" And next_host_const = "255.255.255.255" And next_hostsrc_constr <> "0.0.0.0" Then
                If extcondval <> "UA" Then
                    tempval = "access-list " & extaclnumber & " " & exttmpval & " " & ext_prota & " " & next_hostsrc & " " & next_hostsrc_constr & " " & "any " & extcondval & " " & extport1
                    lstruleentry.Items.Add(tempval)
                ElseIf extcondval = "UA" Then
                    tempval = "access-list " & extaclnumber & " " & exttmpval & " " & ext_prota & " " & next_hostsrc & " " & next_hostsrc_constr & " " & "any"
                    lstruleentry.Items.Add(tempval)
                End If
            Else
                If extcondval <> "UA" Then
                    ' A zero source wildcard is shown with the host keyword. Any other wildcard is
                    ' printed after the address.
                    If next_hostsrc_constr = "0.0.0.0" Then
                        tempval = "access-list " & extaclnumber & " " & exttmpval & " " & ext_prota & " " & "host " & next_hostsrc & " " & tempstr & " " & next_host_const & " " & extcondval & " " & extport1
                        lstruleentry.Items.Add(tempval)
                    Else
                        tempval = "access-list " & extaclnumber & " " & exttmpval & " " & ext_prota & " " & next_hostsrc & " " & next_hostsrc_constr & " " & tempstr & " " & next_host_const & " " & extcondval & " " & extport1
                        lstruleentry.Items.Add(tempval)
                    End If
                ElseIf extcondval = "UA" Then
                    If next_hostsrc_constr = "0.0.0.0" Then
                        tempval = "access-list " & extaclnumber & " " & exttmpval & " " & ext_prota & " " & "host " & next_hostsrc & " " & tempstr & " " & next_host_const
                        lstruleentry.Items.Add(tempval)
                    Else
                        tempval = "access-list " & extaclnumber & " " & exttmpval & " " & ext_prota & " " & next_hostsrc & " " & next_hostsrc_constr & " " & tempstr & " " & next_host_const
                        lstruleentry.Items.Add(tempval)
                    End If
                End If
            End If
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Named entries are added without the "access-list" prefix and begin with permit or deny. That
    ''' leading word is how display_accesslistnumber, lstruleentry_Click and butdelete tell them
    ''' apart from numbered rules.
    ''' </summary>
    Private Sub fetchnamedacclistdet(ByVal dev_id As Integer)
        Dim nametmpval As String = ""
        Dim tempval As String = ""
        Dim namedacllist As String = ""
        Dim nametmp_val As String = ""
        Dim acllistname As String = ""
        Dim aclnumnamed As Integer
        Dim deny, permit As Boolean
        Dim nampermitval As String
        Dim next_host, next_host_constr, namextcondval, namnext_hostsrc, namnext_hostsrc_constr As String
        Dim port As String
        Dim tempstr As String
        Dim cmdnamd As OleDbCommand = New OleDbCommand("select * from Namd_Aclist where ref_dev =" & dev_id, con)
        Dim drnamd As OleDbDataReader = cmdnamd.ExecuteReader
        If drnamd.HasRows Then
            drnamd.Read()
            acllistname = drnamd.Item(0)
        End If
        drnamd.Close()
        cmdnamd = New OleDbCommand("select * from Namd_Aclist_Det where ref_dev = " & dev_id, con)
        drnamd = cmdnamd.ExecuteReader
        While drnamd.Read
            ' Column layout of Namd_Aclist_Det as read here: 0 and 1 are the permit and deny
            ' flags, and 2 is the protocol. Columns 3 and 4 are the source address and wildcard,
            ' and 7 and 8 are the destination address and wildcard.
            permit = drnamd.Item(0)
            deny = drnamd.Item(1)
            aclnumnamed = drnamd.Item(0)
            nampermitval = drnamd.Item(2)
            namnext_hostsrc = drnamd.Item(3)
            namnext_hostsrc_constr = drnamd.Item(4)
            next_host = drnamd.Item(5)
            port = drnamd.Item(6)
            tempstr = drnamd.Item(7)
            next_host_constr = drnamd.Item(8)
            namextcondval = drnamd.Item(9)
            Dim nextprtcl As String = drnamd.Item(10)
            If permit = True Then
                nametmp_val = "permit"
            ElseIf deny = True Then
                nametmp_val = "deny"
            End If
            If namnext_hostsrc = "0.0.0.0" And namnext_hostsrc_constr = "255.255.255.255" And tempstr = "0.0.0.0" And next_host_constr = "255.255.255.255" Then
                tempval = nametmp_val & " " & nampermitval & " " & "any" & " " & "any"
                lstruleentry.Items.Add(tempval)
            Else
                tempval = nametmp_val & " " & nampermitval & " " & "host " & namnext_hostsrc & " " & tempstr & " " & next_host_constr
                lstruleentry.Items.Add(tempval)
            End If
        End While
        drnamd.Close()
    End Sub

    ''' <summary>
    ''' The selected entry is removed from the list box before anything else is checked. For a named
    ''' entry, the method then stops, and the entry stays gone until the next Activated reload.
    ''' </summary>
    Private Sub butdelete_Click(sender As Object, e As EventArgs) Handles butdelete.Click
        Dim stargx() As String
        Dim cmdnum As Integer
        Dim del_command As String
        If lstruleentry.SelectedItem <> "" Then
            del_command = lstruleentry.SelectedItem
            lstruleentry.Items.Remove(lstruleentry.SelectedItem)
            stargx = Split(del_command)
            If UBound(stargx) > 0 Then
                If stargx(0) = "access-list" Then
                    ' The list number is the second word of the entry. For example, "access-list
                    ' 10 permit any" gives 10.
                    cmdnum = stargx(1)

                ElseIf stargx(0) = "deny" Or stargx(0) = "permit" Then
                    MsgBox("There is no command to delete named access-list", , "CYDEVEX")
                    Exit Sub
                End If
            End If
        Else
            MsgBox("select item from the list box for editing", , "CYDEVEX")
            Exit Sub
        End If
        ' The command and the config-mode prompt are passed to modciscocp.multicmdlevelcheck2
        ' through the shared prompt and query_rec values, not as arguments. If the entry was a
        ' single word, cmdnum stays 0.
        prompt = "(config)#"
        query_rec = "no access-list " & cmdnum
        modciscocp.multicmdlevelcheck2()
    End Sub

    ''' <summary>
    ''' Works like display_accesslistnumber but uses the clicked entry. The combo and box therefore
    ''' always describe the current selection before Edit or Associate is pressed.
    ''' </summary>
    Private Sub lstruleentry_Click(sender As Object, e As EventArgs) Handles lstruleentry.Click
        Dim tempval As String = ""
        Dim namedacllist As String = ""
        Dim acllistnumber As String = ""
        Dim dev_id As Integer
        Dim stlistarr() As String
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            dev_id = dr.Item(0)
        End If
        dr.Close()

        If lstruleentry.Items.Count > 0 Then
            tempval = lstruleentry.SelectedItem
        End If
        stlistarr = Split(tempval, " ")
        If stlistarr(0) = "access-list" Then
            txtaclnumname.Text = stlistarr(1)
            acllistnumber = txtaclnumname.Text
            If acllistnumber >= 1 And acllistnumber <= 99 Then
                cboacltype.Text = "Standard Rule"
            ElseIf acllistnumber >= 100 And acllistnumber <= 199 Then
                cboacltype.Text = "Extended Rule"
            End If
        ElseIf stlistarr(0) = "deny" Or stlistarr(0) = "permit" Then
            cmd = New OleDbCommand("select * from Namd_Aclist where ref_dev =" & dev_id, con)
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                namedacllist = dr.Item(0)
            End If
            dr.Close()
            txtaclnumname.Text = namedacllist
            cboacltype.Text = "Named Acl Rule"
        End If
       

    End Sub

    Private Sub cboacltype_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboacltype.KeyPress
        ' Discarding every keystroke means the combo text can only come from the drop-down or from
        ' code. This keeps it equal to one of the three type strings that Add, Edit and the
        ' display methods compare against.
        e.Handled = True
    End Sub
End Class
