' Collects the source and destination addresses and masks for a device's VPN traffic access list,
' validates them, and stores them through the shared OleDb connection `con` for the device named
' in `deviceused`. `save_check` runs when Next is clicked and then hands the joined values to
' `checkforuserans`. That method grades them against the lab's stored correct answers and, once
' every answer for the device is matched, flags the lab as passed. On load, `fetch_acldet` refills
' the four fields from the device's first saved detail row. Both paths use `functoret_devindex` to
' turn the device name into a key.
Imports System.Data.OleDb
Public Class frmvpnwizard6
    Private Sub butback_Click(sender As Object, e As EventArgs) Handles butback.Click
        ' Back discards this step and reopens the fourth wizard form.
        Me.Dispose()
        Dim newdlg As New frmvpnwizard4
        newdlg.Show()
    End Sub
    Private Sub butnext_Click(sender As Object, e As EventArgs) Handles butnext.Click
        ' Next moves on only when `save_check` returns True; a failed check leaves this form open.
        If save_check() = False Then
            Exit Sub
        End If
        Me.Dispose()
        Dim newdlg As New frmvpnwizard5
        newdlg.Show()
    End Sub
    ''' <summary>
    ''' Returns False at the first failed check, after showing a message. It returns True even when
    ''' nothing was saved: if only the source address and the destination mask are filled, neither
    ''' branch below fires, and the save block needs all four fields.
    ''' </summary>
    Private Function save_check() As Boolean
        Dim straclname As String = "vpntraffic"
        Dim intaclnum As Boolean
        intaclnum = True
        Dim cmd As OleDbCommand
        Dim strprotocoltype As String = "ip"
        Dim strmapname As String
        strmapname = "map1"
        Dim devindex As Integer
        devindex = functoret_devindex()
        Dim allowproceed As Boolean
        allowproceed = True

        ' Validation runs only when both addresses are given: it checks first that both masks are
        ' present, then checks the four fields in order with `CheckValidate`. An invalid field is
        ' cleared and focused.
        If txtsourceipadd.Text <> "" And txtdestipadd.Text <> "" Then
            If txtsourcemask.Text = "" Then
                MsgBox("Please enter the source mask address", vbOKOnly, "VPN Configuration")
                allowproceed = False
                Return allowproceed
            End If
            If txtdestmask.Text = "" Then
                MsgBox("Please enter destination mask address", vbOKOnly, "VPN Configuration")
                allowproceed = False
                Return allowproceed
            End If
            If CheckValidate(txtsourceipadd.Text) = False Then
                MsgBox("Enter valid source ip address", vbOKOnly, "VPN Configuration")
                txtsourceipadd.Text = ""
                txtsourceipadd.Focus()
                allowproceed = False
                Return allowproceed
            End If
            If CheckValidate(txtsourcemask.Text) = False Then
                MsgBox("Enter valid source mask address", vbOKOnly, "VPN Configuration")
                txtsourcemask.Text = ""
                txtsourcemask.Focus()
                allowproceed = False
                Return allowproceed
            End If
            If CheckValidate(txtdestipadd.Text) = False Then
                MsgBox("Enter valid destination ip address", vbOKOnly, "VPN Configuration")
                txtdestipadd.Text = ""
                txtdestipadd.Focus()
                allowproceed = False
                Return allowproceed
            End If
            If CheckValidate(txtdestmask.Text) = False Then
                MsgBox("Enter valid destination mask address", vbOKOnly, "VPN Configuration")
                txtdestmask.Text = ""
                txtdestmask.Focus()
                allowproceed = False
                Return allowproceed
            End If
        ElseIf txtsourceipadd.Text <> "" And txtsourcemask.Text <> "" And txtdestipadd.Text = "" Then
            MsgBox("Enter the destination address and mask")
            txtdestipadd.Focus()
            allowproceed = False
            Return allowproceed
        End If
        ' Saving needs all four fields to be non-empty; the checks above have already validated
        ' them when this point is reached.
        If txtsourceipadd.Text <> "" And txtdestipadd.Text <> "" And txtsourcemask.Text <> "" And txtdestmask.Text <> "" Then
            Dim straclvalue As String
            ' The list name row is inserted at most once per device, so repeated visits do not
            ' duplicate it.
            If check_aclnameexists(devindex, straclname) = False Then
                cmd = New OleDbCommand("insert into Namd_Aclist(acl_name,ref_dev) values(?," & devindex & ")", con)
                cmd.Parameters.AddWithValue("?", straclname)
                cmd.ExecuteNonQuery()
            End If
            ' The duplicate check matches only the device, source address and destination address.
            ' The same addresses with different masks count as existing, and in that case neither
            ' the insert nor the crypto map update runs.
            If check_acldet_exists(devindex) = False Then
                cmd = New OleDbCommand("insert into Namd_Aclist_Det(acl_pmt,prot_type,saddr,swcmask,daddr,dwcmask,ref_dev) values(" & intaclnum & ",'" & strprotocoltype & "',?,?,?,?," & devindex & ")", con)
                cmd.Parameters.AddWithValue("?", txtsourceipadd.Text)
                cmd.Parameters.AddWithValue("?", txtsourcemask.Text)
                cmd.Parameters.AddWithValue("?", txtdestipadd.Text)
                cmd.Parameters.AddWithValue("?", txtdestmask.Text)
                cmd.ExecuteNonQuery()
                ' Links the fixed list name to the device's crypto map named "map1", only when a
                ' new detail row was just added.
                cmd = New OleDbCommand("update tbl_vpncryptomap_info set Acl_Name ='" & straclname & "' where dev_ref=" & devindex & " and map_name='" & strmapname & "'", con)
                cmd.ExecuteNonQuery()

            End If


            straclvalue = txtsourceipadd.Text & "#" & txtsourcemask.Text & "#" & txtdestipadd.Text & "#" & txtdestmask.Text
            checkforuserans(straclvalue)
        End If
        Return allowproceed
    End Function
    ''' <summary>
    ''' Returns True when any detail row for the device has the current source and destination text;
    ''' the masks are ignored.
    ''' </summary>
    Private Function check_acldet_exists(ByVal devnum As Integer) As Boolean
        Dim cmd As OleDbCommand
        Dim alclrdr As OleDbDataReader
        cmd = New OleDbCommand("select * from Namd_Aclist_Det where ref_dev=" & devnum & " and saddr=? and daddr=?", con)
        cmd.Parameters.AddWithValue("?", txtsourceipadd.Text)
        cmd.Parameters.AddWithValue("?", txtdestipadd.Text)
        alclrdr = cmd.ExecuteReader
        If alclrdr.HasRows = True Then
            check_acldet_exists = True
        Else
            check_acldet_exists = False
        End If
        alclrdr.Close()
    End Function
    Private Function check_aclnameexists(ByVal devnum As Integer, ByVal straclname As String) As Boolean
        Dim cmd As New OleDbCommand("select * from Namd_Aclist where acl_name=? and ref_dev=" & devnum, con)
        cmd.Parameters.AddWithValue("?", straclname)
        Dim aclrdr As OleDbDataReader = cmd.ExecuteReader
        If aclrdr.HasRows = True Then
            check_aclnameexists = True
        Else
            check_aclnameexists = False
        End If
        aclrdr.Close()
    End Function
    ''' <summary>
    ''' Clears the lab success flag first, so it ends True only if `update_labanswerstable` moves
    ''' the lab to passed during this call. Each answer row for the lab and device whose column 3
    ''' matches `tmpuservalue`, ignoring case, is marked as answered. After each mark the full set
    ''' is checked for completion.
    ''' </summary>
    Private Sub checkforuserans(ByVal tmpuservalue As String)
        gblnlabsuccess = False
        Dim cmd As OleDbCommand
        Dim crdr As OleDbDataReader
        Dim strdevname As String
        Dim strcorresptime As String
        Dim strcorresppparam As String
        Dim strcorresstr As String
        cmd = New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("?", deviceused)
        crdr = cmd.ExecuteReader
        While crdr.Read
            strdevname = crdr.Item(1)
            strcorresptime = crdr.Item(2)
            strcorresppparam = crdr.Item(3)
            strcorresstr = crdr.Item(5)
            If strdevname = deviceused Then
                If UCase(tmpuservalue) = UCase(strcorresppparam) Then
                    cmd = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    cmd.Parameters.AddWithValue("?", deviceused)
                    cmd.Parameters.AddWithValue("?", strcorresppparam)
                    cmd.ExecuteNonQuery()
                    If checkfor_corans() = True Then
                        update_labanswerstable()
                    End If
                End If
            End If
        End While
        crdr.Close()
    End Sub
    ''' <summary>
    ''' With no matching row, `islabsuccess` keeps its default False, so the flag is still set and
    ''' the update touches no rows. An already passed lab leaves the flag False.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim cmd As OleDbCommand
        Dim crdr As OleDbDataReader
        Dim islabsuccess As Boolean
        cmd = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("?", deviceused)
        crdr = cmd.ExecuteReader
        If crdr.HasRows = True Then
            crdr.Read()
            islabsuccess = crdr.Item(0)
        End If
        crdr.Close()
        If islabsuccess = False Then
            gblnlabsuccess = True
            cmd = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            cmd.Parameters.AddWithValue("?", deviceused)
            cmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Compares the total answer rows for the lab and device with those marked yes. For example, 3
    ''' of 3 gives True and 2 of 3 gives False; zero rows also gives True because 0 equals 0.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim cmd As OleDbCommand
        Dim crdr As OleDbDataReader
        Dim intnoofcordries As Integer
        Dim intnofuseransyes As Integer
        cmd = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("?", deviceused)
        crdr = cmd.ExecuteReader
        crdr.Read()
        intnoofcordries = crdr.Item(0)
        crdr.Close()

        cmd = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        cmd.Parameters.AddWithValue("?", deviceused)
        crdr = cmd.ExecuteReader
        crdr.Read()
        intnofuseransyes = crdr.Item(0)
        crdr.Close()

        If intnoofcordries = intnofuseransyes Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function

    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmvpnwizard6_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a close reported as `UserClosing` clears `blnisfrunning`; every other close reason
        ' leaves it unchanged.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub
    ''' <summary>
    ''' Returns the first column of the first row in the table named by `rdevtble` whose name
    ''' matches `deviceused`. With no match, the result stays at the Integer default of 0.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", deviceused)
        rdr = cmd.ExecuteReader
        If rdr.HasRows = True Then
            rdr.Read()
            functoret_devindex = rdr.Item(0)
        End If
        rdr.Close()
    End Function
    Private Sub frmvpnwizard6_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        fetch_acldet()
    End Sub
    ''' <summary>
    ''' Prefills from column positions 3, 4, 7 and 8 of the first detail row for the device. With no
    ''' row, the fields keep their designer values.
    ''' </summary>
    Private Sub fetch_acldet()
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim devspecnum As Integer
        devspecnum = functoret_devindex()
        cmd = New OleDbCommand("select * from Namd_Aclist_Det where ref_dev=" & devspecnum, con)
        rdr = cmd.ExecuteReader
        If rdr.HasRows = True Then
            rdr.Read()
            txtsourceipadd.Text = rdr.Item(3)
            txtsourcemask.Text = rdr.Item(4)
            txtdestipadd.Text = rdr.Item(7)
            txtdestmask.Text = rdr.Item(8)
        End If
        rdr.Close()
    End Sub
End Class
