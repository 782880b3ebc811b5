' This form is the second step of a VPN wizard for the device named by deviceused. On load it
' fills the interface combo from the device's interface table and refills the pre-shared key, peer
' address and interface saved earlier. On Next it validates the input, then inserts or updates
' that device's rows in tbl_vpninfo and tbl_vpncryptomap_info. It then builds a key#peer#interface
' string and compares it with the lab's stored correct answers. strintnamearr is built during Load
' and read by the save path, so Load must run before any save.
Imports System.Data.OleDb
Public Class frmvpnwizard2
    ''' <summary>
    ''' Each filled slot holds "displayname#rawname" for one interface, and the last slot is always
    ''' an empty placeholder left by the ReDim Preserve in fill_interfacetypecombo.
    ''' </summary>
    Dim strintnamearr() As String
    ''' <summary>
    ''' Moves to step three only when save_check has validated and saved the input; on any
    ''' validation failure the user stays on this form.
    ''' </summary>
    Private Sub butnext_Click(sender As System.Object, e As System.EventArgs) Handles butnext.Click

        If Not save_check() Then Exit Sub

        ' Disposes this form before opening the next one, so only one wizard step is open at a
        ' time.
        Dispose()
        Dim frm As New frmvpnwizard3
        frm.Show()

    End Sub

    ''' <summary>
    ''' Goes back to step one without validating or saving anything typed here.
    ''' </summary>
    Private Sub butback_Click(sender As System.Object, e As System.EventArgs) Handles butback.Click
        Dispose()
        Dim frm As New frmvpnwizard1
        frm.Show()
    End Sub

    ''' <summary>
    ''' Unlike Next and Back, Cancel uses Close, so FormClosing runs for this path.
    ''' </summary>
    Private Sub butcancel_Click(sender As System.Object, e As System.EventArgs) Handles butcancel.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Clears blnisfrunning only when the close reason is UserClosing; other close reasons leave
    ''' the flag as it was.
    ''' </summary>
    Private Sub frmvpnwizard2_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False

        End Select
    End Sub

    ''' <summary>
    ''' Discards every typed character, so the interface can only be picked from the list, although
    ''' code can still set Text directly.
    ''' </summary>
    Private Sub cboaccinterface_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cboaccinterface.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Returns True when the key is empty and the peer is also empty (nothing to save), or when all
    ''' checks pass and the rows are written; it returns False after showing a message and focusing
    ''' the bad field.
    ''' </summary>
    Private Function save_check() As Boolean
        Dim cmd As OleDbCommand
        Dim intdevnum As Integer
        Dim blnret As Boolean

        blnret = True
        ' If no device row matches deviceused, functoret_devindex returns the Integer default 0,
        ' and the saves below use dev_ref 0.
        intdevnum = functoret_devindex()
        If txtpresharekey.Text <> "" Then
            If txtpeeripadd.Text = "" Then
                MsgBox("please enter the peer ip address", , "VPN Configuration")
                txtpeeripadd.Focus()
                blnret = False
                Exit Function

            ElseIf Not (validate_presharekey(txtpresharekey.Text)) Then
                MsgBox("Enter valid pre-shared key", , "VPN Configuration")
                txtpresharekey.Focus()
                blnret = False
                Exit Function
            ElseIf Not (CheckValidate(txtpeeripadd.Text)) Then
                MsgBox("Enter valid peer ip address", , "VPN Configuration")
                txtpeeripadd.Text = ""
                txtpeeripadd.Focus()
                blnret = False
                Exit Function
            ElseIf cboaccinterface.Text = "" Then
                MsgBox("Select the interface")
                blnret = False
                Exit Function
            Else
                ' Keeps at most one tbl_vpninfo row per device written by this form: insert on
                ' first save, update afterwards.
                If Not check_crypto_dataexists(intdevnum) Then
                    ' OLE DB binds ? placeholders by position, not by the parameter names, so the
                    ' AddWithValue calls must stay in the same order as the placeholders.
                    cmd = New OleDbCommand("insert into tbl_vpninfo(dev_ref,crypto_presharekey,crypto_peeraddress) values(" & intdevnum & ",?,?)", con)
                    cmd.Parameters.AddWithValue("@presharekey", txtpresharekey.Text)
                    cmd.Parameters.AddWithValue("@peeraddress", txtpeeripadd.Text)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("update tbl_vpninfo set crypto_presharekey=?, crypto_peeraddress=? where dev_ref=" & intdevnum, con)
                    cmd.Parameters.AddWithValue("@presharekey", txtpresharekey.Text)
                    cmd.Parameters.AddWithValue("@peeraddress", txtpeeripadd.Text)
                    cmd.ExecuteNonQuery()

                End If
                ' Saves the crypto map only after the vpninfo row, passing the interface name as
                ' shown in the combo; save_cryptomaptable maps it back to the raw name.
                save_cryptomaptable(cboaccinterface.Text, intdevnum, txtpeeripadd.Text)

                Dim tmpuservalue As String
                tmpuservalue = txtpresharekey.Text & "#" & txtpeeripadd.Text & "#" & cboaccinterface.Text
                checkforuserans(tmpuservalue)


            End If

        Else
            ' A peer address with no key is rejected, but both fields empty passes and nothing is
            ' written.
            If txtpresharekey.Text = "" And txtpeeripadd.Text <> "" Then
                MsgBox("Please enter the pre-shared key", , "VPN configuration")
                txtpresharekey.Focus()
                blnret = False
                Exit Function

            End If

        End If
        save_check = blnret

    End Function
    ''' <summary>
    ''' Writes one crypto map row per device with the fixed map name "map1" (used for both map
    ''' columns) and sequence number 10, inserting or updating according to check_crypto_mapexists.
    ''' </summary>
    Private Function save_cryptomaptable(ByVal strintname As String, ByVal devnum As Integer, ByVal strpeeradd As String)
        Dim cmd As OleDbCommand
        Dim tmpstrmapname As String
        Dim tmpintseqnum As Integer
        Dim tmpstrintname As String
        Dim tmpstrintipadd As String
        Dim intincrement As Integer
        Dim tmpsplitstringarr() As String

        tmpstrmapname = "map1"
        tmpintseqnum = 10
        tmpstrintname = strintname
        ' The display name is passed here because fetch_deviceinterfaceip does its own lookup in
        ' strintnamearr.
        tmpstrintipadd = fetch_deviceinterfaceip(devnum, strintname)

        intincrement = 0
        ' Stops one short of UBound because the last slot is always the empty placeholder; if no
        ' entry matches, the name is stored as given.
        For intincrement = 0 To UBound(strintnamearr) - 1
            tmpsplitstringarr = Split(strintnamearr(intincrement), "#")
            If Trim(tmpstrintname) = Trim(tmpsplitstringarr(0)) Then
                tmpstrintname = tmpsplitstringarr(1)
                Exit For
            End If

        Next
        If Not check_crypto_mapexists(devnum) Then

            cmd = New OleDbCommand("insert into tbl_vpncryptomap_info(dev_ref,map_name,peer_add,int_name,int_map_name,seq_num,int_ipadd) values(" & devnum & ",?,?,?,?," & tmpintseqnum & ",?)", con)
            cmd.Parameters.AddWithValue("@map_name", tmpstrmapname)
            cmd.Parameters.AddWithValue("@peer_add", strpeeradd)
            cmd.Parameters.AddWithValue("@int_name", tmpstrintname)
            cmd.Parameters.AddWithValue("@int_map_name", tmpstrmapname)
            cmd.Parameters.AddWithValue("@int_ipadd", tmpstrintipadd)
            cmd.ExecuteNonQuery()
        ElseIf check_crypto_mapexists(devnum) Then
            cmd = New OleDbCommand("update tbl_vpncryptomap_info set map_name=?,peer_add=?,int_name=?,int_map_name=?,seq_num=" & tmpintseqnum & ",int_ipadd=? where dev_ref=" & devnum, con)
            cmd.Parameters.AddWithValue("@map_name", tmpstrmapname)
            cmd.Parameters.AddWithValue("@peer_add", strpeeradd)
            cmd.Parameters.AddWithValue("@int_name", tmpstrintname)
            cmd.Parameters.AddWithValue("@int_map_name", tmpstrmapname)
            cmd.Parameters.AddWithValue("@int_ipadd", tmpstrintipadd)
            cmd.ExecuteNonQuery()
        End If


    End Function
    ''' <summary>
    ''' Translates the display name to the raw interface name through strintnamearr, then returns
    ''' column 3 of the first matching interface row, or "" when none matches.
    ''' </summary>
    Private Function fetch_deviceinterfaceip(ByVal dev_id As Integer, ByVal strintname As String) As String
        Dim tmpstrintipadd As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim intincrement As Integer
        Dim tmpsplitstringarr() As String
        tmpstrintipadd = ""
        intincrement = 0
        For intincrement = 0 To UBound(strintnamearr) - 1
            tmpsplitstringarr = Split(strintnamearr(intincrement), "#")
            If Trim(strintname) = Trim(tmpsplitstringarr(0)) Then
                strintname = tmpsplitstringarr(1)
                Exit For
            End If

        Next
        ' dev_id is concatenated as a number while the interface name is bound as a parameter.
        cmd = New OleDbCommand("select * from " & riptbl & " where ref=" & dev_id & " and int_name=?", con)
        cmd.Parameters.AddWithValue("@int_name", If(strintname, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            tmpstrintipadd = reader.Item(3)
        End If

        reader.Close()
        fetch_deviceinterfaceip = tmpstrintipadd

    End Function
    ''' <summary>
    ''' Returns True when any crypto map row exists for the device; the reader is closed before
    ''' returning either way.
    ''' </summary>
    Private Function check_crypto_mapexists(ByVal intdevnum As Integer) As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader

        cmd = New OleDbCommand("select * from tbl_vpncryptomap_info where dev_ref=" & intdevnum, con)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            check_crypto_mapexists = True
        Else
            check_crypto_mapexists = False

        End If
        reader.Close()

    End Function
    ''' <summary>
    ''' Resets gblnlabsuccess, then for each stored answer of this lab and device that equals the
    ''' user value ignoring case, marks userans true and checks whether every answer is now marked.
    ''' </summary>
    Private Sub checkforuserans(ByVal tmpuservalue As String)
        Dim cmd As OleDbCommand
        'fetch the corresponding ans
        Dim reader As OleDbDataReader
        Dim cmd1 As OleDbCommand
        Dim dbcorans As String
        Dim dbdevname As String
        ' The flag stays False unless update_labanswerstable finds the lab not yet marked as
        ' passed.
        gblnlabsuccess = False
        Dim dbansval As String
        Dim dbqnum As String
        cmd = New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        reader = cmd.ExecuteReader
        Do While reader.Read()

            dbdevname = reader(1)
            dbqnum = reader(2)
            dbcorans = reader(3)

            dbansval = reader(5)
            ' Repeats the devname filter from the query on the row values, so only rows whose
            ' devname equals deviceused are considered.
            If dbdevname = deviceused Then
                If UCase(tmpuservalue) = UCase(dbcorans) Then
                    cmd1 = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    cmd1.Parameters.AddWithValue("@devname", If(deviceused, ""))
                    cmd1.Parameters.AddWithValue("@corans", If(dbcorans, ""))
                    cmd1.ExecuteNonQuery()
                    'save the answer index to access check to true
                    If checkfor_corans() Then
                        ' Runs only once every answer row for this lab and device has userans set,
                        ' as counted by checkfor_corans.
                        update_labanswerstable()
                    End If
                End If
            End If
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Sets gblnlabsuccess and writes labsuccess=yes only if labsuccess was not already true; with
    ''' no matching row, blnlabsucc stays False, the flag is set and the update changes no rows.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim blnlabsucc As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        cmd = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            blnlabsucc = reader.Item(0)
        End If
        reader.Close()

        If Not blnlabsucc Then
            gblnlabsuccess = True
            cmd = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cmd.ExecuteNonQuery()
        End If


    End Sub
    ''' <summary>
    ''' Counts all answer rows for this lab and device, then those with userans = yes; for example 3
    ''' of 3 gives True and 2 of 3 gives False.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim intanscnt As Integer
        Dim intusrcnt As Integer

        cmd = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        reader = cmd.ExecuteReader
        reader.Read()
        intanscnt = reader.Item(0)
        reader.Close()

        cmd = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        reader = cmd.ExecuteReader
        reader.Read()
        intusrcnt = reader.Item(0)
        reader.Close()

        If intanscnt = intusrcnt Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If

    End Function
    ''' <summary>
    ''' Returns True when a tbl_vpninfo row exists for the device, choosing between insert and
    ''' update in save_check.
    ''' </summary>
    Private Function check_crypto_dataexists(ByVal intdevnum As Integer) As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        cmd = New OleDbCommand("select * from tbl_vpninfo where dev_ref=" & intdevnum, con)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            check_crypto_dataexists = True
        Else
            check_crypto_dataexists = False

        End If
        reader.Close()
    End Function
    ''' <summary>
    ''' Accepts a key only when every character is an ASCII digit or letter and the length is at
    ''' most 40; an empty string returns False because blnvalid never becomes True.
    ''' </summary>
    Private Function validate_presharekey(ByVal strpresharekey As String) As Boolean
        Dim blnvalid As Boolean
        Dim strtmp As String
        Dim intasciiv As Integer
        Dim intlen As Integer
        Dim inti As Integer
        Dim strtmppresharekey As String
        validate_presharekey = False
        intlen = Len(strpresharekey)
        strtmppresharekey = strpresharekey
        For inti = 1 To Len(strpresharekey)
            strtmp = Microsoft.VisualBasic.Left(strtmppresharekey, 1)
            intasciiv = Asc(strtmp)
            ' The ranges are 48-57 for 0-9, 65-90 for A-Z and 97-122 for a-z; for example "Key#1"
            ' stops at # and fails.
            If (intasciiv >= 48 And intasciiv <= 57) Or (intasciiv >= 65 And intasciiv <= 90) Or (intasciiv >= 97 And intasciiv <= 122) Then
                blnvalid = True
            Else
                blnvalid = False
                Exit For
            End If
            strtmppresharekey = Microsoft.VisualBasic.Right(strtmppresharekey, Len(strtmppresharekey) - 1)
        Next

        ' A 41-character alphanumeric key passes the loop but fails here.
        If intlen <= 40 And blnvalid Then
            validate_presharekey = True


        End If


    End Function
    ''' <summary>
    ''' Returns column 0 of the first device row whose dev_name equals deviceused, or 0 when no row
    ''' matches.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            functoret_devindex = reader(0)
        End If
        reader.Close()

    End Function

    ''' <summary>
    ''' Starts strintnamearr with one empty slot, and fills the combo before the saved details are
    ''' loaded, so the saved interface can be shown over the filled list.
    ''' </summary>
    Private Sub frmvpnwizard2_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ReDim strintnamearr(0)
        fill_interfacetypecombo()
        fetch_presharekeydetails()
    End Sub
    ''' <summary>
    ''' Refills the key and peer fields from columns 7 and 8 of the device's tbl_vpninfo row, then
    ''' takes the saved interface from column 5 of the crypto map row for that peer.
    ''' </summary>
    Private Sub fetch_presharekeydetails()
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader

        Dim intdevnum As Integer

        intdevnum = functoret_devindex()

        Dim tmpsavedintname As String

        tmpsavedintname = ""


        cmd = New OleDbCommand("select * from tbl_vpninfo where dev_ref=" & intdevnum, con)
        reader = cmd.ExecuteReader


        If reader.HasRows Then
            reader.Read()

            txtpresharekey.Text = reader.Item(7)
            txtpeeripadd.Text = reader.Item(8)
        End If

        reader.Close()
        ' The crypto map lookup needs a peer address, so it is skipped when none was saved.
        If txtpeeripadd.Text <> "" Then
            cmd = New OleDbCommand("select * from tbl_vpncryptomap_info where peer_add=? and dev_ref=" & intdevnum, con)
            cmd.Parameters.AddWithValue("@peer_add", txtpeeripadd.Text)
            reader = cmd.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                tmpsavedintname = reader.Item(5)

            End If
            reader.Close()
        End If

        ' An empty or "UA" saved value leaves the combo text unchanged.
        If tmpsavedintname <> "UA" And tmpsavedintname <> "" Then
            cboaccinterface.Text = tmpsavedintname
        End If

    End Sub

    ''' <summary>
    ''' Adds one combo entry per interface row of the device and records each entry's display name
    ''' with its raw name in strintnamearr; if no device row matches, dev_id stays 0.
    ''' </summary>
    Private Sub fill_interfacetypecombo()

        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim dev_id As Integer
        Dim strintname As String
        strintname = ""
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            dev_id = reader(0)
        End If
        reader.Close()


        cboaccinterface.Items.Clear()


        cmd = New OleDbCommand("select * from " & riptbl & " where ref=" & dev_id, con)
        reader = cmd.ExecuteReader
        Do While reader.Read

            strintname = reader.Item(2)
            ' The combo shows the name after functocheck_waninterfaces, while the raw column value
            ' is kept in strintnamearr for the saves.
            strintname = functocheck_waninterfaces(strintname)

            cboaccinterface.Items.Add(strintname)

            ' Writes into the current empty last slot, for example "shown#raw".
            strintnamearr(UBound(strintnamearr)) = strintname & "#" & reader.Item(2)


            ' Grows the array by one after each row, so the last slot is always empty and the save
            ' loops stop before it.
            ReDim Preserve strintnamearr(UBound(strintnamearr) + 1)


        Loop

        reader.Close()

    End Sub


End Class
