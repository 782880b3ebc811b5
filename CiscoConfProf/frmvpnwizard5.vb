''' <summary>
''' Builds a read-only summary of the VPN settings stored for the device named in deviceused and
''' shows it in txtsummary when the form loads. functoret_devindex first turns that name into a
''' device index. display_ikepolicydetails then uses the index to query the IKE policy table, the
''' transform-set table and the ACL detail table over the shared connection con. Finish and Cancel
''' only close the form, while Back disposes it and opens frmvpnwizard6.
''' </summary>
Public Class frmvpnwizard5
    Private Sub frmvpnwizard5_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                ' blnisfrunning is cleared only when the close reason is UserClosing; any other
                ' close reason leaves it as it was.
                blnisfrunning = False

        End Select
    End Sub

    Private Sub frmvpnwizard5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        display_ikepolicydetails()

    End Sub
    Private Sub display_ikepolicydetails()
        Dim dbcmd As OleDb.OleDbCommand
        Dim vpninforeader As OleDb.OleDbDataReader
        Dim vpninfoquery, codestr, aclist As String
        Dim indexdev As Integer
        Dim ikepol, primaryselected As String
        Dim enc, hsh, dhg, preshkey As String
        Dim vpntranfsetnm, vpntranfsetespenc, vpntranfsetespIntg As String
        ikepol = ""
        primaryselected = ""
        enc = ""
        hsh = ""
        dhg = ""
        preshkey = ""
        vpntranfsetnm = ""
        vpntranfsetespenc = ""
        vpntranfsetespIntg = ""
        aclist = ""

        ' The index must be resolved before the three queries below. If no device matches, it
        ' comes back as 0, so the queries filter on dev_ref=0 and the summary shows empty fields.
        indexdev = functoret_devindex()
        vpninfoquery = "select * from tbl_vpninfo where dev_ref=" + CStr(indexdev)
        dbcmd = New OleDb.OleDbCommand(vpninfoquery, con)
        vpninforeader = dbcmd.ExecuteReader()
        ' Only the first matching row is used, and its columns are read by ordinal position, so
        ' reordering the table's columns changes which values appear. With no rows, each field
        ' keeps its empty-string default.
        If vpninforeader.HasRows = True Then
            vpninforeader.Read()
            ikepol = vpninforeader(4)
            enc = vpninforeader(2)
            hsh = vpninforeader(3)
            dhg = vpninforeader(5)
            preshkey = vpninforeader(7)
        End If
        vpninforeader.Close()
        vpninfoquery = "select * from tbl_vpntranformset_info where dev_ref=" + CStr(indexdev)
        dbcmd = New OleDb.OleDbCommand(vpninfoquery, con)
        vpninforeader = dbcmd.ExecuteReader()
        If vpninforeader.HasRows = True Then
            vpninforeader.Read()
            vpntranfsetnm = vpninforeader(1)
            vpntranfsetespenc = vpninforeader(2)
            vpntranfsetespIntg = vpninforeader(3)

        End If
        vpninforeader.Close()


        'representing selected acl in Namd_Aclist table

        dbcmd = New OleDb.OleDbCommand("select * from Namd_Aclist_Det where ref_dev=" & indexdev, con)
        vpninforeader = dbcmd.ExecuteReader
        ' Every ACL row for the device adds its own rule block. Columns 3 and 4 form the source
        ' side and columns 7 and 8 the destination side.
        Do While vpninforeader.Read
            aclist = aclist & vbCrLf _
              & "IP Sec Rule :" & vbCrLf _
              & "Permit all ip traffic from " & vpninforeader(3) & " " & vpninforeader(4) & " to " & vpninforeader(7) & " " & vpninforeader(8) & vbCrLf
        Loop
        vpninforeader.Close()

        ' The policy values are padded to fixed column widths of 7, 10 and 20 so they line up
        ' under the header. For example, a 3-character ikepol gets Space(4).
        codestr = "Pre-shared key : " & preshkey & vbCrLf _
             & "IKE Policies " & vbCrLf _
             & Space(5) & "-----------------------------------------------------" & vbCrLf _
             & Space(5) & "Hash   DH Group  Authentication      Encryption     " & vbCrLf _
             & Space(5) & "-----------------------------------------------------" & vbCrLf _
             & Space(5) & ikepol & Space(7 - Len(ikepol)) & dhg & Space(10 - Len(dhg)) & enc & Space(20 - Len(enc)) & hsh & vbCrLf & vbCrLf _
             & "Transform Sets     " & vbCrLf _
             & "Name                : " & vpntranfsetnm & vbCrLf _
             & "ESP Encryption      : " & vpntranfsetespenc & vbCrLf _
             & "ESP Integrity       : " & vpntranfsetespIntg & vbCrLf _
             & "Mode                : Tunnel" & vbCrLf & aclist
        txtsummary.Text = codestr
    End Sub
    Private Sub butfinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butfinish.Click
        Me.Close()
    End Sub
    Private Function functoret_devindex() As Integer
        Dim cmdread As OleDb.OleDbCommand
        Dim dbread As OleDb.OleDbDataReader
        Dim indexdev As Integer
        cmdread = New OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        ' A Nothing deviceused is bound as an empty string, so the parameter always carries a
        ' value.
        cmdread.Parameters.AddWithValue("?", If(deviceused, ""))
        dbread = cmdread.ExecuteReader()
        If dbread.HasRows = True Then
            dbread.Read()
            ' Column 0 of the first matching row is taken as the device index. When nothing
            ' matches, indexdev keeps its default of 0.
            indexdev = dbread(0)
        End If
        dbread.Close()
        Return indexdev
    End Function

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()

    End Sub

    Private Sub butback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butback.Click
        ' This form is disposed before frmvpnwizard6 is created and shown.
        Me.Dispose()
        Dim vpnwiz6 As New frmvpnwizard6
        vpnwiz6.Show()


    End Sub
End Class
