' Builds the text for two crypto status displays and answers connectivity checks for the current
' device (deviceused). Each display reads rows from tbl_vpncryptomap_info for that device's router
' table number, formats them into fixed text, and writes the result into the shared buffer1
' instead of returning it. The IPsec display takes its local and remote ident lines from
' fetch_acldetails1. All queries go through the shared connection con, so each reader is closed
' before the next query on it is opened.
Imports System.Data.OleDb
Partial Module modcon



    ''' <summary>
    ''' Returns the extended list text, then the named list text, each preceded by a CRLF; for
    ''' example "A" and "B" give CRLF A CRLF B, and two empty results give an empty string.
    ''' </summary>
    Private Function fetch_acldetails(ByVal intdevnum As Integer) As String
        Dim acldet As String = ""

        Dim extendedacllistdet As String = fetchextendedacclistdet(intdevnum)
        Dim namedacllistdet As String = fetchnamedacclistdet(intdevnum)
        If extendedacllistdet <> "" Then
            acldet += vbCrLf + extendedacllistdet
        End If
        If namedacllistdet <> "" Then
            acldet += vbCrLf + namedacllistdet
        End If

        fetch_acldetails = acldet
    End Function


    Private Sub proctodisp_cryptoisakmp_info()
        Dim qrecinfo As OleDb.OleDbCommand
        Dim devtable_ref As Integer = functoret_devnumfrom_routdevtable(deviceused)
        Dim qreader_routinfo As OleDb.OleDbDataReader
        Dim peer, conn_id_slot As String


        ' Each header word is padded to 22 characters so that the data columns below line up with
        ' it.
        Dim fixedpart As String = "dst                   " + _
                                  "src                   " + _
                                  "state     conn-id   slot"

        qrecinfo = New OleDb.OleDbCommand("select * from tbl_vpncryptomap_info where dev_ref=" + CStr(devtable_ref), con)
        qreader_routinfo = qrecinfo.ExecuteReader


        Do While qreader_routinfo.Read

            peer = CStr(qreader_routinfo.Item(2))
            conn_id_slot = CStr(qreader_routinfo.Item(8))
            ' Pads each value to 22 columns, so a 9-character peer is followed by 13 spaces.
            ' Column 8 fills the second column, the same column the IPsec display uses as the
            ' local address. The state, conn-id and slot text is fixed.
            fixedpart += vbCrLf + peer + Space(22 - Len(peer)) + _
                                  conn_id_slot + Space(22 - Len(conn_id_slot)) + _
                                   "QM_IDLE   1          0" & vbCrLf


        Loop

        qreader_routinfo.Close()
        ' Overwrites buffer1 rather than appending, so only the latest display is kept; with no
        ' rows it holds only the header.
        buffer1 = fixedpart + vbCrLf
    End Sub


    Private Sub proctodisp_cryptoipsecsainfo()
        Dim qrecinfo As OleDb.OleDbCommand
        Dim devtable_ref As Integer
        Dim qreader_routinfo As OleDb.OleDbDataReader

        Dim fixedpart As String = ""
        Dim outerif, crytmapname As String
        Dim lclident_networksubnet As String
        Dim wan_if, securityaccesslistname As String
        Dim remoteident_hostsubnet As String

        lclident_networksubnet = ""

        remoteident_hostsubnet = ""
        securityaccesslistname = ""
        outerif = ""
        wan_if = ""


        devtable_ref = functoret_devnumfrom_routdevtable(deviceused)
        qrecinfo = New OleDb.OleDbCommand("select * from tbl_vpncryptomap_info where dev_ref=" + CStr(devtable_ref), con)
        qreader_routinfo = qrecinfo.ExecuteReader

        ' Only the first matching row is formatted; any further crypto map rows for the device are
        ' ignored.
        If qreader_routinfo.HasRows Then

            qreader_routinfo.Read()
            outerif = CStr(qreader_routinfo.Item(5))
            wan_if = outerif
            ' The interface read from column 5 is passed through functocheck_waninterfaces before
            ' it is shown on the Interface and ip mtu idb lines.
            wan_if = functocheck_waninterfaces(wan_if)
            lclident_networksubnet = CStr(qreader_routinfo.Item(8))
            remoteident_hostsubnet = CStr(qreader_routinfo.Item(2))
            crytmapname = CStr(qreader_routinfo.Item(1))
            ' Supplies the two ident lines, or an empty string when no access list row is found.
            securityaccesslistname = fetch_acldetails1(devtable_ref)
            fixedpart = "Interface : " + wan_if + vbCrLf + _
                        "Crypto map tag: " + crytmapname + " , local addr " + lclident_networksubnet + vbCrLf + _
                       securityaccesslistname + vbCrLf + _
                       "current_peer " + remoteident_hostsubnet + vbCrLf + _
"PERMIT, flags = {origin_is_acl,}" + vbCrLf + _
"local crypto endpt: " + lclident_networksubnet + " , remote crypto endpt.: " + remoteident_hostsubnet + vbCrLf + _
"path mtu 1500, ip mtu 1500, ip mtu idb " + wan_if + vbCrLf + _
"current outbound spi: 0x0A496941(1725832)" + vbCrLf + vbCrLf + _
"<output omitted for brevity>"


        End If
        qreader_routinfo.Close()
        ' With no rows, fixedpart stays empty and buffer1 becomes a lone CRLF.
        buffer1 = fixedpart + vbCrLf

    End Sub

    ''' <summary>
    ''' Looks for an extended access list first and only falls back to the named list when the
    ''' device has no extended rows. Either way, only the first row is used.
    ''' </summary>
    Private Function fetch_acldetails1(ByVal devnum As Integer) As String

        Dim qrecinfo As OleDb.OleDbCommand
        Dim lclident_hostsubnet, lclident_mask, remoteident_hostsubnet, remoteident_mask As String
        Dim qreader_devtable As OleDb.OleDbDataReader
        Dim acl_des As String = ""


        qrecinfo = New OleDb.OleDbCommand("select * from Ext_Aclist where ref_device=" + CStr(devnum), con)
        qreader_devtable = qrecinfo.ExecuteReader
        If qreader_devtable.HasRows Then
            qreader_devtable.Read()
            lclident_hostsubnet = CStr(qreader_devtable.Item(4))
            lclident_mask = CStr(qreader_devtable.Item(5))
            remoteident_hostsubnet = CStr(qreader_devtable.Item(8))
            remoteident_mask = CStr(qreader_devtable.Item(9))

            acl_des = "local ident (addr/mask/prot/port): (" + lclident_hostsubnet + "/" + lclident_mask + "/" + "0/0)" + vbCrLf + _
                        "remote ident (addr/mask/prot/port): (" + remoteident_hostsubnet + "/" + remoteident_mask + "/" + "0/0)" + vbCrLf
        Else
            ' The first reader must be closed before the shared connection can run the second
            ' query.
            qreader_devtable.Close()
            qrecinfo = New OleDb.OleDbCommand("select * from Namd_Aclist_Det where ref_dev=" + CStr(devnum), con)
            qreader_devtable = qrecinfo.ExecuteReader
            If qreader_devtable.HasRows Then
                qreader_devtable.Read()
                ' Named list rows store the same fields one column earlier than extended rows: 3,
                ' 4, 7 and 8 instead of 4, 5, 8 and 9.
                lclident_hostsubnet = CStr(qreader_devtable.Item(3))
                lclident_mask = CStr(qreader_devtable.Item(4))
                remoteident_hostsubnet = CStr(qreader_devtable.Item(7))
                remoteident_mask = CStr(qreader_devtable.Item(8))
                acl_des = "local ident (addr/mask/prot/port): (" + lclident_hostsubnet + "/" + lclident_mask + "/" + "0/0)" + vbCrLf + _
                         "remote ident (addr/mask/prot/port): (" + remoteident_hostsubnet + "/" + remoteident_mask + "/" + "0/0)" + vbCrLf

            End If
        End If
        ' Closes whichever reader is still open, the extended one or the named one.
        qreader_devtable.Close()
        fetch_acldetails1 = acl_des
    End Function

    Public Function checkforconnectivity(ByVal q_str As String) As Boolean
        ' Both the start and source device are set to the current device before route_ping runs.
        ' Its result is also kept in ping_success.
        start_dev = deviceused
        src_dev = deviceused
        ping_success = route_ping(q_str)
        If ping_success = True Then
            Return True
        Else
            Return False
        End If

    End Function

End Module
