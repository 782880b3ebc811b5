' Dialog that adds or edits an IKE policy for the current device and writes each filled field into
' tbl_vpninfo. The OK handler writes the priority first, then each non-empty field, keyed by
' device index and priority. After each write, checkforuserans compares the value with the lab's
' stored correct answers and may mark the lab as done. The mode string passed to the constructor
' decides whether the priority is inserted or updated ("a") or renamed from the old priority,
' whose row is preloaded on Load ("e").
Imports System.Data.OleDb

Public Class Frmaddikepolicy
    ''' <summary>
    ''' Mode flag from the caller: "a" takes the insert-or-update priority path and "e" takes the
    ''' rename path plus preloading; other values skip both.
    ''' </summary>
    Dim strtmptext As String
    ''' <summary>
    ''' Priority of the existing policy in edit mode; it selects the row to load and is the old key
    ''' when renaming.
    ''' </summary>
    Dim strtmptext1 As Integer
    Public Sub New(ByVal strtemptext As String, ByVal strtemptext1 As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        strtmptext = strtemptext
        strtmptext1 = strtemptext1
    End Sub
    ''' <summary>
    ''' Handled = True discards typed keys, so the combo's text only changes by picking a list item
    ''' and stays one of the values added in fill_thecomboboxes.
    ''' </summary>
    Private Sub cbodhgroup_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cbodhgroup.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboencryption_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cboencryption.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboauthentication_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cboauthentication.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The priority is written before the other fields because each later UPDATE finds its row by
    ''' crypto_policyno = txtpriority.Text, so the row must already carry the new priority.
    ''' </summary>
    Private Sub butok_Click(sender As System.Object, e As System.EventArgs) Handles butok.Click
        If txtpriority.Text <> "" Then
            If condtocheck_numeric(txtpriority.Text) = False Then
                MsgBox("Enter valid priority", MsgBoxStyle.OkOnly, "VPN configuration")
                txtpriority.Focus()
                Exit Sub
            Else
                ' Val runs first and OrElse short-circuits, so a long digit string such as
                ' "99999999999" never reaches the Integer conversion in condto_checkpriority.
                ' "70000" fails on Val, and "0" passes Val but fails the 1–65535 range.
                If Val(txtpriority.Text) > 65535 OrElse condto_checkpriority(txtpriority.Text) = False Then
                    MsgBox("Priority value must be between 1-65,535", MsgBoxStyle.OkOnly, "VPN configuration")
                    txtpriority.Focus()
                    Exit Sub
                Else
                    If strtmptext = "a" Then
                        update_priority_invpntable()
                    ElseIf strtmptext = "e" Then
                        update_priority_invpntable1()
                    End If

                End If
            End If
            If cboencryption.Text <> "" Then
                update_vpnencryption()
            End If
            If cboauthentication.Text <> "" Then
                update_vpnauthentication()
            End If
            If cbohash.Text <> "" Then
                update_vpnhashgroup()
            End If
            If cbodhgroup.Text <> "" Then
                update_vpndhgroup()
            End If
            ' Lifetime is checked after encryption, authentication, hash and DH group have already
            ' been written. A bad lifetime exits with the form open, but those earlier updates
            ' stay in the table.
            If txtlifetime.Text <> "" Then
                'To check lifetime content
                If condtocheck_numeric(txtlifetime.Text) = False Then
                    MsgBox("Enter valid lifetime", MsgBoxStyle.OkOnly, "VPN configuration")
                    txtlifetime.Focus()
                    Exit Sub
                ElseIf check_delay(txtlifetime.Text) = False Then
                    MsgBox("Lifetime value must be between 60-86400")

                    txtlifetime.Focus()


                    Exit Sub
                End If
                Update_vpn_lifetime()
            End If
        ElseIf txtpriority.Text = "" And (txtlifetime.Text <> "" Or cboencryption.Text <> "" Or cboauthentication.Text <> "" Or cbohash.Text <> "" Or cbodhgroup.Text <> "") Then
            MsgBox("Enter the Priority")
            txtpriority.Focus()
            Exit Sub
        End If
        Close()
    End Sub


    ''' <summary>
    ''' The String is compared with numbers by implicit numeric conversion, so "59" is rejected and
    ''' "3600" is accepted. The caller has already limited the text to digits.
    ''' </summary>
    Private Function check_delay(ByVal cmndvalue As String) As Boolean
        Dim mblncorrect As Boolean = False
        If ((cmndvalue >= 60) And (cmndvalue <= 86400)) Then
            mblncorrect = True
        End If
        Return mblncorrect
    End Function
    ''' <summary>
    ''' The lifetime is concatenated into the SQL as a number; butok_Click has checked it is digits
    ''' only and within 60–86400 first.
    ''' </summary>
    Private Sub Update_vpn_lifetime()
        Dim cmd As OleDbCommand
        Dim intdevnum As Integer = functoret_devindex()
        Dim tmpuservalue As String
        cmd = New OleDbCommand("update tbl_vpninfo set crypto_lifetime=" & txtlifetime.Text & " where dev_ref=" & intdevnum & " and crypto_policyno=" & txtpriority.Text, con)
        cmd.ExecuteNonQuery()
        tmpuservalue = txtlifetime.Text
        checkforuserans(tmpuservalue)
    End Sub
    Private Sub update_vpndhgroup()
        Dim cmd As OleDbCommand
        Dim intdevnum As Integer = functoret_devindex()
        Dim tmpuservalue As String
        cmd = New OleDbCommand("update tbl_vpninfo set crypto_group=? where dev_ref=" & intdevnum & " and crypto_policyno=" & txtpriority.Text, con)
        cmd.Parameters.AddWithValue("@crypto_group", cbodhgroup.Text)
        cmd.ExecuteNonQuery()
        tmpuservalue = cbodhgroup.Text
        checkforuserans(tmpuservalue)
    End Sub
    ''' <summary>
    ''' Same pattern as the other field updates: a parameterised value, a WHERE on device index and
    ''' current priority, then grading of the value written.
    ''' </summary>
    Private Sub update_vpnhashgroup()
        Dim cmd As OleDbCommand
        Dim intdevnum As Integer = functoret_devindex()
        Dim tmpuservalue As String
        cmd = New OleDbCommand("update tbl_vpninfo set crypto_hash=? where dev_ref=" & intdevnum & " and crypto_policyno=" & txtpriority.Text, con)
        cmd.Parameters.AddWithValue("@crypto_hash", cbohash.Text)
        cmd.ExecuteNonQuery()
        tmpuservalue = cbohash.Text
        checkforuserans(tmpuservalue)
    End Sub
    Private Sub update_vpnauthentication()
        Dim cmd As OleDbCommand
        Dim intdevnum As Integer = functoret_devindex()
        Dim tmpuservalue As String
        cmd = New OleDbCommand("update tbl_vpninfo set crypto_authentication=? where dev_ref=" & intdevnum & " and crypto_policyno=" & txtpriority.Text, con)
        cmd.Parameters.AddWithValue("@crypto_authentication", cboauthentication.Text)
        cmd.ExecuteNonQuery()
        tmpuservalue = cboauthentication.Text
        checkforuserans(tmpuservalue)
    End Sub
    Private Sub update_vpnencryption()
        Dim cmd As OleDbCommand
        Dim intdevnum As Integer = functoret_devindex()
        Dim tmpuservalue As String
        cmd = New OleDbCommand("update tbl_vpninfo set crypto_encryption=? where dev_ref=" & intdevnum & " and crypto_policyno=" & txtpriority.Text, con)
        cmd.Parameters.AddWithValue("@crypto_encryption", cboencryption.Text)
        cmd.ExecuteNonQuery()
        tmpuservalue = cboencryption.Text
        checkforuserans(tmpuservalue)
    End Sub
    ''' <summary>
    ''' If the device has no tbl_vpninfo row, a new row is inserted with only dev_ref and the
    ''' priority. Otherwise crypto_policyno is set on every row with that dev_ref, because the WHERE
    ''' has no priority condition.
    ''' </summary>
    Private Sub update_priority_invpntable()
        Dim cmd As OleDbCommand
        Dim intdevnum As Integer = functoret_devindex()
        Dim tmpuservalue As String
        If check_crypto_dataexists(intdevnum) = False Then
            cmd = New OleDbCommand("insert into tbl_vpninfo(dev_ref,crypto_policyno) values(" & intdevnum & "," & txtpriority.Text & ")", con)
            cmd.ExecuteNonQuery()
        Else
            cmd = New OleDbCommand("update tbl_vpninfo set crypto_policyno=" & txtpriority.Text & " where dev_ref=" & intdevnum, con)
            cmd.ExecuteNonQuery()
        End If
        tmpuservalue = txtpriority.Text
        checkforuserans(tmpuservalue)
    End Sub
    ''' <summary>
    ''' In edit mode the row is found by the old priority (strtmptext1) and moved to the new one, so
    ''' the field updates after it find the row under the new key.
    ''' </summary>
    Private Sub update_priority_invpntable1()
        Dim cmd As OleDbCommand
        Dim intdevnum As Integer = functoret_devindex()
        Dim tmpuservalue As String
        cmd = New OleDbCommand("update tbl_vpninfo set crypto_policyno =" & txtpriority.Text & " where dev_ref=" & intdevnum & " and crypto_policyno=" & strtmptext1, con)
        cmd.ExecuteNonQuery()
        tmpuservalue = txtpriority.Text
        checkforuserans(tmpuservalue)
    End Sub
    ''' <summary>
    ''' Clears gblnlabsuccess, then reads every correct-answer row for this lab and device. If the
    ''' written value matches a row's stored answer, ignoring case, that answer is marked as given.
    ''' Columns are read by position (1 device, 3 correct answer).
    ''' </summary>
    Private Sub checkforuserans(ByVal tmpuservalue As String)
        Dim cmd As OleDbCommand
        Dim cmd1 As OleDbCommand
        Dim cmdtmpreader As OleDbDataReader
        Dim tmpdonetext As String, dbtmpdevice As String, dbtmpcorans As String
        gblnlabsuccess = False
        cmd = New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        cmdtmpreader = cmd.ExecuteReader
        Dim dbcmdquestion As String
        While cmdtmpreader.Read()
            dbtmpdevice = cmdtmpreader.Item(1)
            dbcmdquestion = cmdtmpreader.Item(2)
            dbtmpcorans = cmdtmpreader.Item(3)
            tmpdonetext = cmdtmpreader.Item(5)
            If (dbtmpdevice = deviceused) Then
                If UCase(tmpuservalue) = UCase(dbtmpcorans) Then
                    ' Every row for this lab, device and answer text is marked. Lab completion is
                    ' checked again after each match.
                    cmd1 = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    cmd1.Parameters.AddWithValue("@devname", If(deviceused, ""))
                    cmd1.Parameters.AddWithValue("@corans", dbtmpcorans)
                    cmd1.ExecuteNonQuery()
                    If checkfor_corans() Then
                        update_labanswerstable()
                    End If
                End If
            End If
        End While
        cmdtmpreader.Close()
    End Sub
    ''' <summary>
    ''' True when the number of answer rows for this lab and device equals the number already
    ''' marked. For example, 4 rows with 4 marked gives True and 4 with 3 gives False.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim cmd As OleDbCommand
        Dim cmdtmpreader As OleDbDataReader
        Dim intdbcount As Integer, intplaanswercount As Integer
        cmd = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        cmdtmpreader = cmd.ExecuteReader
        cmdtmpreader.Read()
        intdbcount = cmdtmpreader.Item(0)
        cmdtmpreader.Close()
        cmd = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        cmdtmpreader = cmd.ExecuteReader
        cmdtmpreader.Read()
        intplaanswercount = cmdtmpreader.Item(0)
        cmdtmpreader.Close()
        If intdbcount = intplaanswercount Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sets gblnlabsuccess and labsuccess only when the stored flag is not already true. If
    ''' Lab_GUIAnswers has no row, blnavailable stays False and the UPDATE runs but matches nothing.
    ''' A lab already marked successful leaves the global False, as checkforuserans reset it.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim cmd As OleDbCommand
        Dim cmdreader As OleDbDataReader
        Dim blnavailable As Boolean

        cmd = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        cmdreader = cmd.ExecuteReader
        If cmdreader.HasRows Then
            cmdreader.Read()
            blnavailable = cmdreader.Item(0)
        End If
        cmdreader.Close()
        If blnavailable = False Then
            gblnlabsuccess = True
            cmd = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' True if any tbl_vpninfo row exists for the device index, whatever its priority.
    ''' </summary>
    Private Function check_crypto_dataexists(ByVal intdevnum As Integer) As Boolean
        Dim cmd As OleDbCommand
        Dim cmdreader As OleDbDataReader
        cmd = New OleDbCommand("select * from tbl_vpninfo where dev_ref=" & intdevnum, con)
        cmdreader = cmd.ExecuteReader
        If cmdreader.HasRows Then
            check_crypto_dataexists = True
        Else
            check_crypto_dataexists = False
        End If
        cmdreader.Close()
    End Function

    ''' <summary>
    ''' Takes an Integer, so the caller's text is converted on the way in; the caller keeps values
    ''' above 65535 away from this conversion.
    ''' </summary>
    Private Function condto_checkpriority(ByVal intpriority As Integer) As Boolean
        Dim mblncorrect As Boolean = False
        If ((intpriority >= 1) And (intpriority <= 65535)) Then
            mblncorrect = True
        End If
        Return mblncorrect
    End Function
    Private Sub butcancel_Click(sender As System.Object, e As System.EventArgs) Handles butcancel.Click
        Close()
    End Sub
    ''' <summary>
    ''' The combo lists are filled before the edit-mode fetch sets their Text, so the loaded values
    ''' display against a filled list.
    ''' </summary>
    Private Sub Frmaddikepolicy_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        fill_thecomboboxes()
        If strtmptext = "e" Then
            fetch_ikepolicydetails()
        End If
    End Sub
    ''' <summary>
    ''' Loads the row for this device and the old priority into the controls. Columns are read by
    ''' position: 2 authentication, 3 encryption, 4 hash, 5 DH group, 6 lifetime. If no row matches,
    ''' every field stays empty.
    ''' </summary>
    Private Sub fetch_ikepolicydetails()
        Dim cmd As OleDbCommand
        Dim intdevnum As Integer = functoret_devindex()
        cmd = New OleDbCommand("select * from tbl_vpninfo where dev_ref=" & intdevnum & " and crypto_policyno=" & strtmptext1, con)
        Dim cmdreader As OleDbDataReader
        cmdreader = cmd.ExecuteReader
        If cmdreader.HasRows Then
            cmdreader.Read()
            txtpriority.Text = strtmptext1
            cboencryption.Text = cmdreader.Item(3).ToString()
            cboauthentication.Text = cmdreader.Item(2).ToString()
            cbohash.Text = cmdreader.Item(4).ToString()
            cbodhgroup.Text = cmdreader.Item(5).ToString()
            txtlifetime.Text = cmdreader.Item(6).ToString()
        End If
        cmdreader.Close()
    End Sub
    ''' <summary>
    ''' These strings are the only values the read-only combos can hold, so they are also the only
    ''' values written to the table and compared with the correct answers.
    ''' </summary>
    Private Sub fill_thecomboboxes()
        cboencryption.Items.Add("aes")
        cboencryption.Items.Add("aes-192")
        cboencryption.Items.Add("aes-256")
        cboencryption.Items.Add("des")
        cboencryption.Items.Add("3des")

        cboauthentication.Items.Add("crack")
        cboauthentication.Items.Add("pre-share")
        cboauthentication.Items.Add("rsa-sig")

        cbohash.Items.Add("md5")
        cbohash.Items.Add("sha")


        cbodhgroup.Items.Add("group1")
        cbodhgroup.Items.Add("group2")
        cbodhgroup.Items.Add("group5")
    End Sub
    'Condition for inputting only numbers
    Private Function condtocheck_numeric(ByVal cmdval As String) As Boolean
        Dim pbliaschar As Integer, pblstr As String, pblnopermitted As Boolean = False
        Dim strtempstring As String = cmdval
        For i As Integer = 1 To Len(cmdval)
            pblstr = Strings.Left(strtempstring, 1)
            pbliaschar = Asc(pblstr)
            If pbliaschar >= 48 And pbliaschar <= 57 Then
                pblnopermitted = True
            Else
                pblnopermitted = False
                Exit For
            End If
            strtempstring = Strings.Right(strtempstring, Len(strtempstring) - 1)
        Next
        Return pblnopermitted

    End Function
    ''' <summary>
    ''' Finds the current device by name in the table named by rdevtble and returns the first column
    ''' of the first match. A missing device returns 0, and a null device name is searched as an
    ''' empty string.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim cmd As OleDbCommand
        Dim cmdreader As OleDbDataReader
        Dim intdevnum As Integer
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmdreader = cmd.ExecuteReader
        If cmdreader.HasRows Then
            cmdreader.Read()
            intdevnum = cmdreader.Item(0)
        End If
        cmdreader.Close()
        Return intdevnum
    End Function
End Class
