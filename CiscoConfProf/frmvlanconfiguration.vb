' Lets the user keep a list of VLAN numbers and names and the VTP mode, domain and password for
' the device named in deviceused. On load, the grid and VTP fields are filled from the database
' over the shared connection con. Add validates the input and appends a grid row. Delete removes a
' row from the grid and from vlan_info at once. OK sends each row and VTP setting as command text
' by setting prompt and query_rec before each multicmdlevelcheck2 call. Every action is also
' passed to checkfor_userans, which marks matching expected answers for lab gintlabind and flags
' the lab as passed once all of them are marked.
Imports System.Data.OleDb

Public Class frmvlanconfiguration

    ''' <summary>
    ''' Checks run in this order: a number is present, it lies in 1 to 1005, an optional name is
    ''' alphanumeric and no longer than 40 characters, the number is not 1 and it is not already in
    ''' the grid. The VTP mode check happens later, inside add_vlandetailsto_grid. Everything runs
    ''' only when dev_used_ind equals 2.
    ''' </summary>
    Private Sub butadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butadd.Click

        If dev_used_ind = 2 Then
            If txtvlannumber.Text <> "" Then
                If condfor_vlannumber() = False Then
                    MsgBox("Invalid Vlan number(value between 1 - 1005)", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtvlannumber.Text = ""
                    txtvlannumber.Focus()
                    Exit Sub
                End If

                ' The name is checked only when one is typed; an empty name gets a generated
                ' default in add_vlandetailsto_grid.
                If (txtvlanname.Text <> "") Then
                    Dim blnvalidvlanname As Boolean = condtocheck_vlanname(txtvlanname.Text)
                    If (blnvalidvlanname = False) Then
                        MsgBox("Enter valid vlan name", MsgBoxStyle.OkOnly, "CYDEVEX")
                        txtvlanname.Text = ""
                        txtvlanname.Focus()
                        Exit Sub
                    End If
                End If

                If (txtvlannumber.Text = "" And txtvlanname.Text <> "") Then
                    MsgBox("Enter the vlan number", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtvlannumber.Focus()
                    Exit Sub
                End If


                Dim vlan_num As Integer = Val(txtvlannumber.Text)
                ' checkvlanexists rescans the grid on each of these branch tests, and each scan
                ' gives the same answer because nothing changes between them.
                If checkvlanexists() = False And vlan_num <> 1 Then
                    add_vlandetailsto_grid()
                ElseIf checkvlanexists() = False And vlan_num = 1 Then
                    MsgBox("VLAN " & vlan_num & " is the default vlan give a different number", MsgBoxStyle.OkOnly, "CYDEVEX")
                    Exit Sub
                ElseIf checkvlanexists() = True Then
                    MsgBox("This Vlan number already exists,give a different number", MsgBoxStyle.OkOnly, "CYDEVEX")
                    Exit Sub
                End If
            Else
                MsgBox("Enter the vlan number", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtvlannumber.Focus()
                Exit Sub
            End If
        Else
            MsgBox("Please select the proper device for configuration", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Compares the textbox number, parsed with Val, to column 0 of each grid row converted with
    ''' CInt, and stops at the first match. With rows "10" and "20" and an input of 20, it returns
    ''' True at row index 1.
    ''' </summary>
    Private Function checkvlanexists() As Boolean
        Dim i_cal As Integer
        Dim vln_num As Integer = Val(txtvlannumber.Text)
        checkvlanexists = False
        For i_cal = 0 To dgvlandet.Rows.Count - 1
            Dim vlannum = CInt(dgvlandet.Rows(i_cal).Cells(0).Value)
            If vlannum = vln_num Then
                checkvlanexists = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Adds a row only if the stored VTP mode for the device is not client and the mode combo
    ''' currently reads server or transparent. Otherwise it shows a message and adds nothing.
    ''' </summary>
    Private Sub add_vlandetailsto_grid()
        Dim vlanname As String
        Dim vlannumber As String
        Dim remaininglen As New Integer
        Dim row_index As New Integer

        ' Both conditions must hold: the stored mode is not client, and the combo currently reads
        ' "server" or "transparent".
        If vtpmode_check() = True And (cbovtpmode.Text = "server" Or cbovtpmode.Text = "transparent") Then
            row_index = 0
            ' The default name pads the number with zeros to four digits and prefixes VLAN. For
            ' "5", the length is 1, so the loop runs for 1 to 3 and adds three zeros, giving
            ' VLAN0005. "123" gives VLAN0123. For "1000", the loop runs from 4 to 3, which is zero
            ' times, giving VLAN1000.
            If txtvlanname.Text = "" Then
                vlannumber = txtvlannumber.Text
                vlanname = vlannumber
                remaininglen = Len(vlanname)
                For row_index = remaininglen To 3
                    vlanname = "0" & vlanname
                Next
                vlanname = "VLAN" + vlanname
            Else
                vlannumber = txtvlannumber.Text
                vlanname = txtvlanname.Text
            End If
            ' The count is read before Add, so it is the position the appended row takes.
            row_index = dgvlandet.Rows.Count()  'Next Index
            dgvlandet.Rows.Add()
            dgvlandet.Rows(row_index).Cells(0).Value = vlannumber
            dgvlandet.Rows(row_index).Cells(1).Value = vlanname
        Else
            MsgBox("switch should be either in server or transparent mode to configure vlan", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Appends one grid row per vlan_info record whose ref_dev is this device's index, taking the
    ''' number from column 0 and the name from column 1. intvlanrow starts at 0, so this relies on
    ''' the grid being empty, which Load ensures by clearing it first.
    ''' </summary>
    Private Sub fetch_vlandetails()
        Dim lntvlanno As Integer
        Dim strvlanname As String
        Dim intvlanrow As Integer
        Dim intdevindex As Integer
        ' functoret_devindex returns 0 when the device is not found, so the query then matches
        ' ref_dev = 0.
        intdevindex = functoret_devindex()
        Dim ocmddevknow As New OleDbCommand("select * from vlan_info where ref_dev=" & intdevindex, con)
        Dim odrdevknow As OleDbDataReader = ocmddevknow.ExecuteReader()
        While odrdevknow.Read
            dgvlandet.Rows.Add()
            lntvlanno = odrdevknow.Item(0)
            strvlanname = odrdevknow.Item(1)
            dgvlandet.Rows(intvlanrow).Cells(0).Value = CStr(lntvlanno)
            dgvlandet.Rows(intvlanrow).Cells(1).Value = strvlanname
            intvlanrow = intvlanrow + 1
        End While
        odrdevknow.Close()

    End Sub

    ''' <summary>
    ''' The table named by rvblestble holds one row per Config_Variable and one column per device.
    ''' Each lookup takes the value from the column whose name equals deviceused, using a
    ''' case-sensitive StrComp. A value of "NA" leaves the password or domain box unchanged.
    ''' </summary>
    Private Sub fetch_vtpdetails()
        Dim odatadapterfrdeviceinfo As OleDbDataAdapter
        Dim resnt_dt_table As New DataTable
        Dim strvtppass As String
        Dim strvtpmode As String
        Dim strvtpdomname As String
        strvtppass = ""
        strvtpmode = ""
        strvtpdomname = ""
        odatadapterfrdeviceinfo = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'vtp_pass' ", con)
        odatadapterfrdeviceinfo.Fill(resnt_dt_table)
        For Each row As DataRow In resnt_dt_table.Rows
            For Each colmn As DataColumn In resnt_dt_table.Columns
                If StrComp(colmn.ColumnName, deviceused) = 0 Then
                    strvtppass = CStr(row.Item(colmn))
                    Exit For
                End If
            Next
        Next
        If strvtppass <> "NA" Then
            txtpassword.Text = strvtppass
        End If
        ' The table is reused; clearing its rows keeps the earlier result from mixing into the
        ' next Fill.
        resnt_dt_table.Rows.Clear()
        odatadapterfrdeviceinfo = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'vtp_mode' ", con)
        odatadapterfrdeviceinfo.Fill(resnt_dt_table)
        For Each row As DataRow In resnt_dt_table.Rows
            For Each colmn As DataColumn In resnt_dt_table.Columns
                If StrComp(colmn.ColumnName, deviceused) = 0 Then
                    strvtpmode = CStr(row.Item(colmn))
                    Exit For
                End If
            Next
        Next
        ' The mode is copied as read, even when it is "NA" or empty.
        cbovtpmode.Text = strvtpmode
        resnt_dt_table.Rows.Clear()
        odatadapterfrdeviceinfo = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'vtp_domain' ", con)
        odatadapterfrdeviceinfo.Fill(resnt_dt_table)
        For Each row As DataRow In resnt_dt_table.Rows
            For Each colmn As DataColumn In resnt_dt_table.Columns
                If StrComp(colmn.ColumnName, deviceused) = 0 Then
                    strvtpdomname = CStr(row.Item(colmn))
                    Exit For
                End If
            Next
            ' This Exit For leaves the row loop, so only the first vtp_domain row is read.
            Exit For
        Next
        If strvtpdomname <> "NA" Then
            txtdomainname.Text = strvtpdomname
        End If
    End Sub

    ''' <summary>
    ''' Looks up the device by name in the table named by rdevtble and returns column 0 of the first
    ''' matching row. With no match, the function keeps its default of 0. OleDb binds the ? by
    ''' position, so the parameter name is not used. If() passes an empty string when deviceused is
    ''' Nothing.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim ocmddeviceinfo As OleDbCommand
        Dim odrdeviceinfo As OleDbDataReader
        ocmddeviceinfo = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        ocmddeviceinfo.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        odrdeviceinfo = ocmddeviceinfo.ExecuteReader
        If odrdeviceinfo.HasRows Then
            odrdeviceinfo.Read()
            functoret_devindex = odrdeviceinfo.Item(0)
        End If
        odrdeviceinfo.Close()
    End Function

    ''' <summary>
    ''' Walks the string from the left and accepts only ASCII digits (48 to 57), uppercase letters
    ''' (65 to 90) and lowercase letters (97 to 122). The first other character jumps to the label
    ''' with a False flag. The length limit is applied afterwards. "Sales10" passes, "Sales-10"
    ''' fails at the hyphen (45), and an empty string fails because the flag is never set.
    ''' </summary>
    Private Function condtocheck_vlanname(ByVal cmdval As String) As Boolean
        Dim intaschval As Integer
        Dim blnvales As Boolean
        Dim instrlenval As Integer = Len(cmdval)
        Dim stralreadyval As String = cmdval
        Dim stralnow As String
        For ind = 1 To Len(cmdval)
            stralnow = Microsoft.VisualBasic.Strings.Left(stralreadyval, 1)
            intaschval = Asc(stralnow)
            If (intaschval >= 48 And intaschval <= 57) Or (intaschval >= 65 And intaschval <= 90) Or (intaschval >= 97 And intaschval <= 122) Then
                blnvales = True
            Else
                blnvales = False
                GoTo ifsuccnum
            End If
            ' Drops the first character so that the next Left call reads the following one.
            stralreadyval = Microsoft.VisualBasic.Strings.Right(stralreadyval, Len(stralreadyval) - 1)
        Next
ifsuccnum:
        'To Check Length not more than 40
        condtocheck_vlanname = False
        If instrlenval <= 40 And blnvales = True Then
            condtocheck_vlanname = True
        End If
    End Function

    ''' <summary>
    ''' Val turns an empty or non-numeric entry into 0, which falls below the range. The bounds 1
    ''' and 1005 are both accepted, and 1006 is refused.
    ''' </summary>
    Private Function condfor_vlannumber() As Boolean
        If Val(txtvlannumber.Text) >= 1 And Val(txtvlannumber.Text) <= 1005 Then
            condfor_vlannumber = True
        Else
            condfor_vlannumber = False
        End If
    End Function

    Private Sub txtvlannumber_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtvlannumber.KeyPress
        ' Blocks every non-digit key except control keys such as Backspace.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub frmvlanconfiguration_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only the UserClosing reason clears blnisfrunning; other close reasons leave it as it
        ' was.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub

    Private Sub frmvlanconfiguration_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The grid is cleared first because fetch_vlandetails writes rows starting at index 0.
        dgvlandet.Rows.Clear()
        fetch_vlandetails()
        fetch_vtpdetails()
    End Sub

    ''' <summary>
    ''' Handles the first selected row found. It records a "delete#&lt;number&gt;" answer, removes
    ''' the VLAN from the database, then removes the grid row. The Exit For stops after one row, so
    ''' other selected rows are left in place.
    ''' </summary>
    Private Sub butdelete_Click(sender As Object, e As EventArgs) Handles butdelete.Click
        If dev_used_ind = 2 Then
            If dgvlandet.Rows.Count > 0 Then
                Dim index_ofrow As Integer = -1
                If dgvlandet.Rows.Count = 0 Then
                    MsgBox("No rows to delete")
                    Exit Sub
                End If
                For indx_ind = 0 To dgvlandet.Rows.Count - 1
                    If dgvlandet.Rows(indx_ind).Selected = True Then
                        Dim inde As Integer = dgvlandet.CurrentRow.Index
                        index_ofrow = indx_ind
                        Dim vlan_num As Integer = CInt(dgvlandet.Rows(indx_ind).Cells(0).Value)
                        Dim userans As String = "delete#" & vlan_num
                        checkfor_userans(userans)
                        delete_vlandetails(vlan_num)
                        dgvlandet.Rows.Remove(dgvlandet.Rows(indx_ind))
                        Exit For
                    End If
                Next
                If index_ofrow = -1 Then
                    MsgBox("Please select a row to delete")
                    Exit Sub
                End If
            Else
                MsgBox("Vlan is not configured , or there is no rows to delete", MsgBoxStyle.OkOnly, "CYDEVEX")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The existence scan covers the vlan_info rows of every device, while the DELETE is limited to
    ''' this number and this device's index. DELETE * is Access/Jet SQL syntax.
    ''' </summary>
    Private Sub delete_vlandetails(ByVal intvlannum As Integer)
        Dim odracvlaninfo As OleDbDataReader
        Dim ocmdvlaninfo As OleDbCommand
        Dim blnvlandetexists As Boolean
        ocmdvlaninfo = New OleDbCommand("SELECT * from vlan_info  ", con)
        odracvlaninfo = ocmdvlaninfo.ExecuteReader

        blnvlandetexists = False
        While odracvlaninfo.Read
            If intvlannum = odracvlaninfo.Item(0) Then
                blnvlandetexists = True
                Exit While
            End If
        End While
        odracvlaninfo.Close()
        If blnvlandetexists = True Then
            'Delete if record is there already
            ocmdvlaninfo = New OleDbCommand("DELETE * from vlan_info where vlan_num = " & intvlannum & " and ref_dev=" & functoret_devindex(), con)
            ocmdvlaninfo.ExecuteNonQuery()
        End If

    End Sub

    ''' <summary>
    ''' Each grid row becomes a command such as "vlan 10 name Sales" with the answer key "10#Sales".
    ''' Then the mode ("vtp server", key "vtp#server"), the domain and the password follow, each
    ''' sent only when its field is non-empty. A domain or password that fails validation stops the
    ''' handler after the earlier commands have already gone out, and the form stays open.
    ''' </summary>
    Private Sub butok_Click(sender As Object, e As EventArgs) Handles butok.Click
        Dim intvlanindex As Integer
        Dim strvlannum As String
        Dim strvlanname As String
        If dev_used_ind = 2 Then
            prompt = "(vlan)#"
            If dgvlandet.Rows.Count > 0 Then
                For intvlanindex = 0 To dgvlandet.Rows.Count - 1
                    strvlannum = CStr(dgvlandet.Rows(intvlanindex).Cells(0).Value)
                    strvlanname = CStr(dgvlandet.Rows(intvlanindex).Cells(1).Value)
                    query_rec = "vlan " & strvlannum & " name " & strvlanname
                    multicmdlevelcheck2()
                    Dim userans As String = strvlannum & "#" & strvlanname
                    checkfor_userans(userans)
                Next
            End If
            If cbovtpmode.Text <> "" Then
                prompt = "(vlan)#"
                query_rec = "vtp " & cbovtpmode.Text
                multicmdlevelcheck2()
                Dim userans As String = "vtp#" & cbovtpmode.Text
                checkfor_userans(userans)
            End If
            If txtdomainname.Text <> "" Then
                Dim blnvaliddomname As Boolean = condtocheck_domainname(txtdomainname.Text)
                If (blnvaliddomname = False) Then
                    MsgBox("Enter valid domain name", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtdomainname.Text = ""
                    txtdomainname.Focus()
                    Exit Sub
                End If
                prompt = "(vlan)#"
                query_rec = "vtp domain " & txtdomainname.Text
                multicmdlevelcheck2()
                Dim userans As String = "vtp domain#" & txtdomainname.Text
                checkfor_userans(userans)
            End If
            If txtpassword.Text <> "" Then
                ' The password is held to the same alphanumeric, 40-character rule as the domain.
                Dim blnvalidvtppass As Boolean = condtocheck_domainname(txtpassword.Text)
                If (blnvalidvtppass = False) Then
                    MsgBox("Enter valid vtp password", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtpassword.Text = ""
                    txtpassword.Focus()
                    Exit Sub
                End If
                prompt = "(vlan)#"
                query_rec = "vtp password " & txtpassword.Text
                multicmdlevelcheck2()
                Dim userans As String = "vtppass#" & txtpassword.Text
                checkfor_userans(userans)
            End If
        Else
            MsgBox("vlan Configuration allowed only for switches , select proper device", MsgBoxStyle.OkOnly, "CYDEVEX")
        End If
        ' The form closes here even when the device check failed.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Matches one action key against the expected answers for this lab and device. Column 3 holds
    ''' the key and is compared without regard to case, so "10#Sales" matches a stored "10#SALES". A
    ''' match sets userans true on that row. Then checkfor_corans decides whether every expected
    ''' answer is now marked. gblnlabsuccess is reset first, so after several calls it reflects only
    ''' the last one.
    ''' </summary>
    Private Sub checkfor_userans(ByVal tmpuservalue As String)
        Dim ocmdcoranssolution As OleDbCommand
        Dim ocmduserupdation As OleDbCommand
        Dim ordrcoanssoln As OleDbDataReader
        Dim devname As String
        Dim checkval As String
        Dim explainst As String
        Dim answertext As String
        Dim condval As Boolean

        gblnlabsuccess = False
        ocmdcoranssolution = New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        ocmdcoranssolution.Parameters.AddWithValue("@devname", If(deviceused, ""))
        ordrcoanssoln = ocmdcoranssolution.ExecuteReader
        While ordrcoanssoln.Read
            'Fetching Details of the record present
            devname = CStr(ordrcoanssoln.Item(1))
            checkval = CStr(ordrcoanssoln.Item(2))
            explainst = CStr(ordrcoanssoln.Item(3))
            answertext = CStr(ordrcoanssoln.Item(5))
            If devname = deviceused Then
                If UCase(tmpuservalue) = UCase(explainst) Then
                    'Corrections
                    ocmduserupdation = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    ocmduserupdation.Parameters.AddWithValue("@devname", If(deviceused, ""))
                    ocmduserupdation.Parameters.AddWithValue("@corans", If(explainst, ""))
                    ocmduserupdation.ExecuteNonQuery()
                    condval = checkfor_corans()
                    If condval Then
                        'Update Lab_GUIAnswers Table
                        update_labanswerstable()
                    End If
                End If
            End If
        End While
        ordrcoanssoln.Close()
    End Sub
    ''' <summary>
    ''' Returns True when the number of expected rows for this lab and device equals the number
    ''' already marked userans = yes. With 4 expected and 3 marked it returns False, and the fourth
    ''' match makes it True.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        'Check if the Device has configured all the answers in it Corresponding Table 
        Dim ocmdcoranscount, ocmdanswercount As OleDbCommand
        Dim ordcoranscount, ordranswercount As OleDbDataReader
        Dim corans_cnt, ans_cnt As Integer
        ocmdcoranscount = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        ocmdcoranscount.Parameters.AddWithValue("@devname", If(deviceused, ""))
        ordcoranscount = ocmdcoranscount.ExecuteReader
        ordcoranscount.Read()
        corans_cnt = ordcoranscount.Item(0)
        ordcoranscount.Close()

        ocmdanswercount = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and " _
                                        & "devname=?", con)
        ocmdanswercount.Parameters.AddWithValue("@devname", If(deviceused, ""))
        ordranswercount = ocmdanswercount.ExecuteReader
        ordranswercount.Read()
        ans_cnt = ordranswercount.Item(0)
        ordranswercount.Close()

        If corans_cnt = ans_cnt Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
    ''' <summary>
    ''' Reads labsuccess for this lab and device. If the value is false, or no row exists (which
    ''' leaves the default False), it sets gblnlabsuccess and writes yes. A lab already marked
    ''' passed leaves both unchanged.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim blnlabsuccess As Boolean
        Dim ocmdanswerstate As OleDbCommand
        Dim ocmdupdate As OleDbCommand
        Dim ordranswerstate As OleDbDataReader
        ocmdanswerstate = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        ocmdanswerstate.Parameters.AddWithValue("@devname", If(deviceused, ""))
        ordranswerstate = ocmdanswerstate.ExecuteReader
        If ordranswerstate.HasRows Then
            ordranswerstate.Read()
            blnlabsuccess = ordranswerstate.Item(0)
        End If
        ordranswerstate.Close()
        If blnlabsuccess = False Then
            gblnlabsuccess = True
            ocmdupdate = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            ocmdupdate.Parameters.AddWithValue("@devname", If(deviceused, ""))
            ocmdupdate.ExecuteNonQuery()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Examines only the first vtp_mode row, matching the device column without regard to case. It
    ''' returns False for "client" in any case and True for any other value. With no row or no
    ''' matching column, it keeps the default False, so the add is refused.
    ''' </summary>
    Private Function vtpmode_check() As Boolean
        'Function returns false if vtp mode is client
        Dim ostdataadaptcolcheck As OleDbDataAdapter
        Dim restbl_dtablecolcheck As New DataTable
        ostdataadaptcolcheck = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'vtp_mode' ", con)
        ostdataadaptcolcheck.Fill(restbl_dtablecolcheck)
        For Each srow As DataRow In restbl_dtablecolcheck.Rows
            For Each sclmn As DataColumn In restbl_dtablecolcheck.Columns
                Dim sclmnval As String
                sclmnval = sclmn.ColumnName
                If StrComp(sclmnval, deviceused, vbTextCompare) = 0 Then
                    If StrComp(srow(sclmn), "client", vbTextCompare) = 0 Then
                        vtpmode_check = False
                    Else
                        vtpmode_check = True
                    End If
                    Exit For
                End If
            Next
            Exit For
        Next
    End Function

    ''' <summary>
    ''' Applies the same rules as condtocheck_vlanname and serves both the VTP domain and the
    ''' password. "corp01" passes, while "corp.net" fails at the dot.
    ''' </summary>
    Private Function condtocheck_domainname(ByVal cmdval As String) As Boolean
        Dim intaschval As Integer
        Dim blnvales As Boolean
        Dim instrlenval As Integer = Len(cmdval)
        Dim stralreadyval As String = cmdval
        Dim stralnow As String
        For ind = 1 To Len(cmdval)
            stralnow = Microsoft.VisualBasic.Strings.Left(stralreadyval, 1)
            intaschval = Asc(stralnow)
            If (intaschval >= 48 And intaschval <= 57) Or (intaschval >= 65 And intaschval <= 90) Or (intaschval >= 97 And intaschval <= 122) Then
                blnvales = True
            Else
                blnvales = False
                GoTo ifsuccnum
            End If
            stralreadyval = Microsoft.VisualBasic.Strings.Right(stralreadyval, Len(stralreadyval) - 1)
        Next
ifsuccnum:
        'To Check Length not more than 40
        condtocheck_domainname = False
        If instrlenval <= 40 And blnvales = True Then
            condtocheck_domainname = True
        End If
    End Function

    ''' <summary>
    ''' Closes without sending any commands. VLAN deletions already made in the database stay in
    ''' effect.
    ''' </summary>
    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
End Class
