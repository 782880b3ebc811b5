' Edits a NAT inside-source translation rule for the current device and, when the entry matches a
' stored expected answer, records lab progress. On load the form fills its pickers from the
' database, each query keyed by the device index that functoret_devindex looks up from deviceused.
' OK builds an "ip nat inside source list" command into the shared query_rec, with prompt set to
' "(config)#", and hands it to multicmdlevelcheck2. It then passes an ACL#target key to
' checkfor_userans, which flags matching answer rows. Once checkfor_corans finds every row
' answered, update_labanswerstable sets the lab's success flag.
Imports System.Data.OleDb

Public Class frmeditaddresstranslationrule

    ''' <summary>
    ''' Only a user-initiated close clears blnbutendis; closes for any other reason leave it as it
    ''' was.
    ''' </summary>
    Private Sub frmeditaddresstranslationrule_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub

    Private Sub frmeditaddresstranslationrule_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both target pickers and their labels stay hidden until cbotype chooses which one
        ' applies.
        lbladdpool.Visible = False
        lblinterface.Visible = False
        cbointerface.Visible = False
        cboaddrpool.Visible = False
        fetch_addresspools()
        fetch_interface()
        fetch_acldetails()
        fetch_natinterfaces()
    End Sub


    ''' <summary>
    ''' Fills the inside and outside labels from this device's interface rows. Names pass through
    ''' functocheck_waninterfaces, as in fetch_interface, so the labels and the interface picker
    ''' show the same form of each name.
    ''' </summary>
    Private Sub fetch_natinterfaces()
        Dim myint As Integer = functoret_devindex()
        Dim blninsideint As Boolean
        Dim blnoutsideint As Boolean
        Dim mycmds As OleDbCommand = New OleDb.OleDbCommand("select int_name,nat_inside_int,nat_outside_int from " & riptbl & " where ref=" & myint, con)
        Dim intreader As OleDbDataReader
        intreader = mycmds.ExecuteReader
        If intreader.HasRows Then
            While intreader.Read
                Dim intname As String = intreader(0)
                intname = functocheck_waninterfaces(intname)
                blninsideint = intreader(1)
                blnoutsideint = intreader(2)
                ' A true inside flag wins over the outside flag, so a row with both set only fills
                ' the inside label; with several flagged rows, each label ends up holding the last
                ' one read.
                If blninsideint = True Then
                    lblinsideinterface.Text = intname
                ElseIf blnoutsideint = True Then
                    lbloutsideinterface.Text = intname
                End If
            End While
        End If
        intreader.Close()
    End Sub

    Private Sub fetch_acldetails()
        Dim myint As Integer = functoret_devindex()
        ' ACL numbers come from the access_list rows tied to this device; with none, the ACL
        ' picker stays empty and OK issues no command.
        Dim mycmds As OleDbCommand = New OleDb.OleDbCommand("select accesslist_num from access_list where ref_devce=" & myint, con)
        Dim acltable As OleDbDataReader
        acltable = mycmds.ExecuteReader
        While acltable.Read
            cboaclnumber.Items.Add(acltable(0))
        End While
        acltable.Close()
    End Sub

    Private Sub fetch_addresspools()
        Dim myint As Integer = functoret_devindex()
        Dim mycmds As OleDbCommand
        Dim natpooltable As OleDbDataReader
        ' Cleared before the refill, so a repeat call would not duplicate pool entries; the other
        ' pickers are not cleared.
        cboaddrpool.Items.Clear()
        mycmds = New OleDb.OleDbCommand("select * from nat_pool where dev_ref=" & myint, con)
        natpooltable = mycmds.ExecuteReader
        While natpooltable.Read
            ' The first column of each nat_pool row is what the user picks and what follows "pool"
            ' in the built command.
            cboaddrpool.Items.Add(natpooltable(0))
        End While
        natpooltable.Close()
    End Sub

    Private Sub fetch_interface()
        Dim myint As Integer = functoret_devindex()
        Dim retval As String = ""
        Dim mycmds As OleDbCommand
        Dim interftable As OleDbDataReader
        mycmds = New OleDb.OleDbCommand("select int_name from " & riptbl & " where ref=" & myint, con)
        interftable = mycmds.ExecuteReader
        While interftable.Read
            retval = interftable(0)
            retval = functocheck_waninterfaces(retval)
            cbointerface.Items.Add(retval)
        End While
        interftable.Close()
    End Sub

    ''' <summary>
    ''' Looks up the device named by deviceused, with null treated as empty, and returns the first
    ''' column of the matching row. When no row matches, retval keeps its default, so 0 is returned
    ''' and the callers' queries then look for ref 0.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim retval As Integer
        Dim mycmds As OleDbCommand
        Dim readervar As OleDbDataReader
        mycmds = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        mycmds.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        readervar = mycmds.ExecuteReader
        If readervar.HasRows Then
            readervar.Read()
            retval = readervar(0)
        End If
        readervar.Close()
        Return retval
    End Function

    ''' <summary>
    ''' Swallowing every key press limits the combo to list choices, so the text read in butok_Click
    ''' and butdelete_Click is a listed value or empty; the other pickers use the same handler
    ''' pattern.
    ''' </summary>
    Private Sub cboaddrpool_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboaddrpool.KeyPress
        e.Handled = True

    End Sub

    Private Sub cbodirection_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbodirection.KeyPress
        e.Handled = True

    End Sub

    Private Sub cbointerface_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbointerface.KeyPress
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Shows only the picker that matches the translation type; any other non-empty text leaves
    ''' visibility unchanged.
    ''' </summary>
    Private Sub cbotype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbotype.SelectedIndexChanged
        If cbotype.Text <> "" Then
            If cbotype.Text = "Address Pool" Then
                cboaddrpool.Visible = True
                cbointerface.Visible = False
                lbladdpool.Visible = True
                lblinterface.Visible = False
            ElseIf cbotype.Text = "Interface" Then
                cboaddrpool.Visible = False
                cbointerface.Visible = True
                lbladdpool.Visible = False
                lblinterface.Visible = True
            End If
        End If
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim myacl As Integer
        Dim addrpoolavlble As String = ""
        Dim intavlble As String = ""
        Dim tmpuserans As String = ""
        ' prompt and query_rec are shared state read by multicmdlevelcheck2, so both must be set
        ' before each call to it.
        prompt = "(config)#"
        If cbotype.Text <> "" Then
            If cbotype.Text = "Address Pool" Then
                If cboaddrpool.Text <> "" Then addrpoolavlble = cboaddrpool.Text
                ' The ACL text is converted to Integer; an empty selection leaves myacl at 0,
                ' which the next check treats as no ACL chosen.
                If cboaclnumber.Text <> "" Then myacl = cboaclnumber.Text
                If addrpoolavlble <> "" And myacl <> 0 Then
                    query_rec = "ip nat inside source list " & myacl & " pool " & addrpoolavlble
                    multicmdlevelcheck2()
                    ' The answer key joins the ACL and pool with "#"; for example, ACL 10 with
                    ' pool P gives "10#P", which checkfor_userans compares case-insensitively with
                    ' stored answers.
                    tmpuserans = myacl & "#" & addrpoolavlble
                    checkfor_userans(tmpuserans)
                End If
            ElseIf cbotype.Text = "Interface" Then
                If cbointerface.Text <> "" Then intavlble = cbointerface.Text
                If cboaclnumber.Text <> "" Then myacl = cboaclnumber.Text
                If intavlble <> "" And myacl <> 0 Then
                    ' The engine takes "Serial0/0" as "Serial 0/0".
                    query_rec = "ip nat inside source list " & myacl & " interface " & Strings.Left(intavlble, InStr(intavlble, "/") - 2) & " " & Mid(intavlble, InStr(intavlble, "/") - 1) & " overload"
                    multicmdlevelcheck2()
                    ' The interface key keeps the unsplit name and appends "#overload", for
                    ' example "10#Serial0/0#overload".
                    tmpuserans = myacl & "#" & intavlble & "#overload"
                    checkfor_userans(tmpuserans)
                End If
            End If
        End If
        ' The form closes even when no command was issued, for example when the type, target or
        ' ACL was left empty.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Walks the expected-answer rows for this lab and device; the fourth column holds the expected
    ''' key. On each case-insensitive match, a second command flags the row userans=true while the
    ''' reader stays open, and the completion check runs again after every match. gblnlabsuccess is
    ''' reset first, so it ends True only if this call completes the lab.
    ''' </summary>
    Private Sub checkfor_userans(ByVal tmpuservalue As String)
        gblnlabsuccess = False
        Dim mycmds1 As OleDbCommand
        Dim myans As OleDbCommand
        Dim ansreader As OleDbDataReader
        Dim myansreader As String
        Dim tmpdevname As String
        Dim tmplabind As String
        Dim tmpcallfrom As String
        mycmds1 = New OleDb.OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        mycmds1.Parameters.AddWithValue("@devname", If(deviceused, ""))
        ansreader = mycmds1.ExecuteReader()
        Do While ansreader.Read
            tmpdevname = ansreader(1)
            tmplabind = ansreader(2)
            tmpcallfrom = ansreader(3)
            myansreader = ansreader(5)
            If tmpdevname = deviceused AndAlso UCase(tmpuservalue) = UCase(tmpcallfrom) Then
                myans = New OleDb.OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                myans.Parameters.AddWithValue("@devname", If(deviceused, ""))
                myans.Parameters.AddWithValue("@corans", If(tmpcallfrom, ""))
                myans.ExecuteNonQuery()
                'set the flag to update the LabGUI_Answers afterall correct 
                If checkfor_corans() = True Then
                    'port to lab_guianswers table updating labsuccess col.
                    update_labanswerstable()
                End If
            End If
        Loop
        ansreader.Close()
    End Sub

    ''' <summary>
    ''' Compares the total number of answer rows for the lab and device with the number already
    ''' flagged; equal counts mean every answer was given. With no rows, both counts are 0 and it
    ''' returns True, but it is only called after a row has matched.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim myquestionanswercnt As Integer
        Dim myuserquestionanswercnt As Integer
        Dim mycmds As OleDbCommand
        Dim ansreader As OleDbDataReader
        mycmds = New OleDb.OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        mycmds.Parameters.AddWithValue("@devname", If(deviceused, ""))
        ansreader = mycmds.ExecuteReader()
        ansreader.Read()
        myquestionanswercnt = ansreader(0)
        ansreader.Close()
        mycmds = New OleDb.OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        mycmds.Parameters.AddWithValue("@devname", If(deviceused, ""))
        ansreader = mycmds.ExecuteReader()
        ansreader.Read()
        myuserquestionanswercnt = ansreader(0)
        ansreader.Close()
        If myquestionanswercnt = myuserquestionanswercnt Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sets labsuccess only when it is not already set, so gblnlabsuccess turns True on the first
    ''' completion only. If no Lab_GUIAnswers row exists, tmplabsuccess stays False, the flag is
    ''' still set, and the update touches no rows.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim tmplabsuccess As Boolean
        Dim mycmds As OleDbCommand
        Dim ansreader As OleDbDataReader
        mycmds = New OleDb.OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        mycmds.Parameters.AddWithValue("@devname", If(deviceused, ""))
        ansreader = mycmds.ExecuteReader()
        If ansreader.HasRows Then
            ansreader.Read()
            tmplabsuccess = ansreader(0)
        End If
        ansreader.Close()
        If tmplabsuccess = False Then
            gblnlabsuccess = True
            mycmds = New OleDb.OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            mycmds.Parameters.AddWithValue("@devname", If(deviceused, ""))
            mycmds.ExecuteNonQuery()
        End If
    End Sub

    Private Sub cboaclnumber_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboaclnumber.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Removal needs both an ACL and a pool and only builds the pool form of the "no" command.
    ''' After a missing choice the form stays open so the user can pick it, and the answer tables
    ''' are never touched here.
    ''' </summary>
    Private Sub butdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butdelete.Click
        If cboaclnumber.Text <> "" Then
            If cboaddrpool.Text <> "" Then
                prompt = "(config)#"
                query_rec = "no ip nat inside source list " & cboaclnumber.Text & " pool " & cboaddrpool.Text
                multicmdlevelcheck2()
            Else
                MsgBox("Select pool name from the drop down box")
                cboaddrpool.Focus()
                Exit Sub
            End If
        Else
            MsgBox("Select acl number from drop down box")
            cboaclnumber.Focus()
            Exit Sub
        End If
        Me.Close()
    End Sub
End Class
