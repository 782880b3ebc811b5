' Records router configuration lines typed in the simulator into OleDb tables for crypto maps,
' IPsec transform sets, ISAKMP policies and keys, and HSRP standby groups. Each update routine
' resolves the current device name in deviceused to the numeric key held in the first column of
' rdevtble. It then splits the shared command text query_rec on spaces and chooses an insert or an
' update from the token count and keywords. The check functions each run one SELECT and report
' whether any row matched, and the routines use them to decide between insert and update. Some
' lines depend on earlier ones through module state: a five-token crypto map line sets
' str_crypto_mapname, which later peer, transform-set, match and interface lines use, and an
' isakmp policy line sets int_cryptopolicyno, which the policy sub-commands use.
Imports System.Data.OleDb

Partial Module modcon


#Region "Crytpo Map Info"

    'update tbl_vpncryptomap_info table
    Private Sub update_crptomaptable()
        ' Handles crypto map lines by token count. Five tokens create or replace the device's map
        ' row. Three tokens fill in peer, transform set, ACL or interface details on the row named
        ' by str_crypto_mapname. When validation fails, a message is put in response and the
        ' routine returns without writing.
        Dim cmd As OleDbCommand
        Dim intdevnum As Integer
        Dim r As OleDbDataReader
        Dim srarry() As String
        Dim strINTaddress As String

        ' Resolves the device key; if deviceused matches no row, intdevnum stays 0 and every
        ' following write is keyed to device 0.
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        ' The reader is closed before any other command runs on the shared con.
        r = cmd.ExecuteReader()
        If r.HasRows Then
            r.Read()
            ' The device key is the first column of the first matching row.
            intdevnum = r(0)
        End If
        r.Close()
        ' Split with no delimiter breaks on single spaces, so repeated spaces yield empty tokens
        ' and shift the indexes used below.
        srarry = Split(query_rec)
        If UBound(srarry) > 0 Then
            ' Five tokens, e.g. "crypto map M1 10 ipsec-isakmp": srarry(2) "M1" is the map name
            ' and srarry(3) "10" the sequence number; the name is kept in str_crypto_mapname for
            ' the three-token lines that follow.
            If UBound(srarry) = 4 Then
                str_crypto_mapname = srarry(2)

                ' A row is inserted only when the device has no map row at all. Otherwise the
                ' update, keyed by dev_ref alone, rewrites map_name and seq_num on every row of
                ' the device, so a new map name replaces the old one. The ElseIf re-runs the same
                ' query.
                If check_crypto_mapexists(intdevnum) = False Then
                    ' OleDb binds ? placeholders by position, not by name, so parameters must be
                    ' added in the order the placeholders appear.
                    cmd = New OleDbCommand("insert into tbl_vpncryptomap_info(dev_ref,map_name,seq_num) values(" & intdevnum & ",?,?)", con)
                    cmd.Parameters.AddWithValue("@map_name", srarry(2))
                    cmd.Parameters.AddWithValue("@seq_num", srarry(3))
                    cmd.ExecuteNonQuery()

                ElseIf check_crypto_mapexists(intdevnum) = True Then

                    cmd = New OleDbCommand("update tbl_vpncryptomap_info set map_name=?,seq_num =? where dev_ref=" & intdevnum, con)
                    cmd.Parameters.AddWithValue("@map_name", srarry(2))
                    cmd.Parameters.AddWithValue("@seq_num", srarry(3))
                    cmd.ExecuteNonQuery()
                End If
            ElseIf UBound(srarry) = 2 Then
                ' The three-token branches test keywords in scmds rather than srarry; the value
                ' written always comes from srarry(2), the third token of query_rec.
                If scmds(1) = "peer" Then    ' peer address
                    ' Targets the row whose map_name equals str_crypto_mapname, so the peer lands
                    ' only after a five-token map line has set that name; if it names no row,
                    ' nothing is updated.
                    cmd = New OleDbCommand("update tbl_vpncryptomap_info set peer_add=? where dev_ref=" & intdevnum & " and map_name=?", con)
                    cmd.Parameters.AddWithValue("@peer_add", srarry(2))
                    cmd.Parameters.AddWithValue("@map_name", If(str_crypto_mapname, ""))
                    cmd.ExecuteNonQuery()

                ElseIf scmds(1) = "transform-set" Then
                    ' The transform set must already exist for this device in
                    ' tbl_vpntranformset_info, as written by update_vpn_transforminfo.
                    If check_transformset_name(intdevnum, srarry(2)) = True Then
                        cmd = New OleDbCommand("update tbl_vpncryptomap_info set transformset_name =? where dev_ref=" & intdevnum & " and map_name=?", con)
                        cmd.Parameters.AddWithValue("@transformset_name", srarry(2))
                        cmd.Parameters.AddWithValue("@map_name", If(str_crypto_mapname, ""))
                        cmd.ExecuteNonQuery()
                    Else
                        ' response carries the error text back to the caller; no table is changed.
                        response = "This Transform set name is not configured"
                        Exit Sub
                    End If

                ElseIf scmds(0) = "match" And scmds(1) = "address" Then
                    'sarry(2) is either acl name or acl number --both need to be validated
                    If check_acl_configured(srarry(2), intdevnum) = True Then
                        ' srarry(2) may be an ACL name or number; check_acl_configured accepts
                        ' either.
                        cmd = New OleDbCommand("update tbl_vpncryptomap_info set Acl_Name =? where dev_ref=" & intdevnum & " and map_name=?", con)
                        cmd.Parameters.AddWithValue("@Acl_Name", srarry(2))
                        cmd.Parameters.AddWithValue("@map_name", If(str_crypto_mapname, ""))
                        cmd.ExecuteNonQuery()
                    Else
                        response = "This ACL number/Name is not defined , please use the configured ACL number/Name"
                        Exit Sub
                    End If

                ElseIf scmds(0) = "crypto" And scmds(1) = "map" Then  'set interface name,interface IP Address and interface map name
                    'srarry(2) = crypto map name
                    strINTaddress = fetch_deviceinterfaceip(intdevnum)
                    ' The map name on the interface line must exist for the device, but the row
                    ' updated is the one named by str_crypto_mapname, so the two coincide only
                    ' when the interface line repeats the current map name.
                    If check_crypto_mapname_exists(intdevnum, srarry(2)) = False Then
                        response = "Mapname doesn't exist ,configure the map name first"
                        Exit Sub
                    ElseIf check_crypto_mapname_exists(intdevnum, srarry(2)) Then

                        ' Stores the current interface_type, its address from riptbl (empty when
                        ' none is found) and the applied map name on the map row.
                        cmd = New OleDbCommand("update tbl_vpncryptomap_info set int_name =?,int_ipadd=?" & _
                                               ",int_map_name=? where dev_ref=" & intdevnum & " and map_name=?", con)
                        cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
                        cmd.Parameters.AddWithValue("@int_ipadd", If(strINTaddress, ""))
                        cmd.Parameters.AddWithValue("@int_map_name", srarry(2))
                        cmd.Parameters.AddWithValue("@map_name", If(str_crypto_mapname, ""))
                        cmd.ExecuteNonQuery()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the fourth column of the first riptbl row for device dev_id and the current
    ''' interface_type, or an empty string when there is no such row. dev_id is untyped and is
    ''' concatenated into the SQL text.
    ''' </summary>
    Private Function fetch_deviceinterfaceip(ByVal dev_id) As String
        Dim cmd As OleDbCommand
        Dim r As OleDbDataReader
        Dim interfaceaddress As String = ""
        cmd = New OleDbCommand("select * from " & riptbl & " where ref=" & dev_id & " and int_name=?", con)
        cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        r = cmd.ExecuteReader()
        If r.HasRows Then
            r.Read()
            interfaceaddress = r(3)
        End If
        r.Close()
        fetch_deviceinterfaceip = interfaceaddress
    End Function
    ''' <summary>
    ''' True when tbl_vpntranformset_info has a row with this name for the device; the reader is
    ''' closed before returning so the caller can run its next command on con.
    ''' </summary>
    Private Function check_transformset_name(ByVal intdevnum As Integer, ByVal strtrname As String) As Boolean
        Dim cmd As OleDbCommand
        Dim r As OleDbDataReader
        cmd = New OleDbCommand("select * from tbl_vpntranformset_info where transformset_name=? and dev_ref=" & intdevnum, con)
        cmd.Parameters.AddWithValue("@transformset_name", If(strtrname, ""))
        r = cmd.ExecuteReader()
        If r.HasRows Then
            check_transformset_name = True
        Else
            check_transformset_name = False
        End If
        r.Close()

    End Function
    ''' <summary>
    ''' Looks up a named ACL first and falls back to numbered ACLs. For "101" with no row in
    ''' Namd_Aclist, condtocheck_numeric decides whether it is numeric; if so, CInt gives 101 and
    ''' Ext_Aclist is searched for acl_num 101 on the device. A non-numeric name missing from
    ''' Namd_Aclist returns False.
    ''' </summary>
    Private Function check_acl_configured(ByVal straclname As String, ByVal devnum As Integer) As Boolean
        Dim cmd As OleDbCommand
        Dim r As OleDbDataReader
        Dim intaclnum As Integer

        cmd = New OleDbCommand("select * from Namd_Aclist where ref_dev=" & devnum & " and acl_name=?", con)
        cmd.Parameters.AddWithValue("@acl_name", If(straclname, ""))
        r = cmd.ExecuteReader()
        If r.HasRows Then
            check_acl_configured = True
        Else
            check_acl_configured = False
        End If
        r.Close()

        ' The function's return variable holds the result of the first lookup, so the fallback
        ' runs only when the name was not found.
        If check_acl_configured = False Then
            If condtocheck_numeric(straclname) = True Then
                intaclnum = CInt(straclname)
                ' Numbered ACLs are matched by integer acl_num, with the device in the column
                ' ref_device.
                cmd = New OleDbCommand("select * from Ext_Aclist where ref_device=" & devnum & " and acl_num=" & intaclnum, con)
                r = cmd.ExecuteReader()
                If r.HasRows Then
                    check_acl_configured = True
                Else
                    check_acl_configured = False
                End If
                r.Close()
            Else
                check_acl_configured = False
            End If
        End If
    End Function
    ''' <summary>
    ''' True when the device has any crypto map row, regardless of map name.
    ''' </summary>
    Private Function check_crypto_mapexists(ByVal intdevnum As Integer) As Boolean
        Dim cmd As OleDbCommand
        Dim r As OleDbDataReader
        cmd = New OleDbCommand("select * from tbl_vpncryptomap_info where dev_ref=" & intdevnum, con)
        r = cmd.ExecuteReader()
        If r.HasRows Then
            check_crypto_mapexists = True
        Else
            check_crypto_mapexists = False
        End If
        r.Close()
    End Function
    ''' <summary>
    ''' True when the device has a crypto map row with exactly this map name; a Nothing name is
    ''' bound as an empty string.
    ''' </summary>
    Private Function check_crypto_mapname_exists(ByVal devnum As Integer, ByVal strmapname As String) As Boolean
        Dim cmd As OleDbCommand
        Dim r As OleDbDataReader

        cmd = New OleDbCommand("select * from tbl_vpncryptomap_info where dev_ref=" & devnum & " and map_name=?", con)
        cmd.Parameters.AddWithValue("@map_name", If(strmapname, ""))
        r = cmd.ExecuteReader()
        If r.HasRows Then
            check_crypto_mapname_exists = True
        Else
            check_crypto_mapname_exists = False
        End If
        r.Close()
    End Function

#End Region


#Region "crypto Transformset Table"

    ''' <summary>
    ''' Stores a transform-set line, e.g. "crypto ipsec transform-set TS1 esp-aes esp-sha-hmac":
    ''' srarry(3) "TS1" is the name, srarry(4) the encryption method and srarry(5) the
    ''' authentication method. srarry(5) is optional and is stored as an empty string when the line
    ''' has five tokens. srarry(3) and srarry(4) are read unconditionally, so the line needs at
    ''' least five tokens.
    ''' </summary>
    Private Sub update_vpn_transforminfo()
        Dim cmd As OleDbCommand
        Dim intdevnum As Integer
        Dim r As OleDbDataReader
        Dim srarry() As String

        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        r = cmd.ExecuteReader()
        If r.HasRows Then
            r.Read()
            intdevnum = r(0)
        End If
        r.Close()
        srarry = Split(query_rec)
        ' Only lines with more than one token are processed; shorter ones return without a write.
        If UBound(srarry) > 0 Then
            ' Routerdemo(config)#get crypto ipcsec transformset command--crypto ipsec transform-set tsset ESP-3DES-SHA
            If crypto_transformset_dataexists(intdevnum) = False Then
                ' A row is inserted only when the device has none. Otherwise the update below,
                ' keyed by dev_ref alone, replaces the name and methods on all of the device's
                ' rows, so defining a second transform set overwrites the first.
                cmd = New OleDbCommand("insert into tbl_vpntranformset_info(dev_ref,transformset_name,encry_method,authentication_method) values(" & intdevnum & _
                       ",?,?,?)", con)
                cmd.Parameters.AddWithValue("@transformset_name", srarry(3))
                cmd.Parameters.AddWithValue("@encry_method", srarry(4))
                cmd.Parameters.AddWithValue("@authentication_method", If(UBound(srarry) >= 5, srarry(5), ""))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("update tbl_vpntranformset_info set transformset_name=?, encry_method=?, authentication_method=?" _
                                         & " where dev_ref=" & intdevnum, con)
                cmd.Parameters.AddWithValue("@transformset_name", srarry(3))
                cmd.Parameters.AddWithValue("@encry_method", srarry(4))
                cmd.Parameters.AddWithValue("@authentication_method", If(UBound(srarry) >= 5, srarry(5), ""))
                cmd.ExecuteNonQuery()
            End If

        End If

    End Sub
    ''' <summary>
    ''' True when the device has any row in tbl_vpntranformset_info.
    ''' </summary>
    Private Function crypto_transformset_dataexists(ByVal intdevnum As Integer) As Boolean
        Dim cmd As OleDbCommand
        Dim r As OleDbDataReader
        cmd = New OleDbCommand("select * from tbl_vpntranformset_info where dev_ref=" & intdevnum, con)
        r = cmd.ExecuteReader()
        If r.HasRows Then
            crypto_transformset_dataexists = True
        Else
            crypto_transformset_dataexists = False
        End If
        r.Close()
    End Function
#End Region

#Region "crypto table updates"
    ''' <summary>
    ''' Handles ISAKMP lines. With four or more tokens, "crypto isakmp policy N" records policy N
    ''' and makes it current in int_cryptopolicyno, and "crypto isakmp key K address A" stores K and
    ''' A. With two or three tokens, a policy sub-command such as "encryption aes" or "lifetime
    ''' 86400" writes srarry(1) into the matching column of the current policy's row. One-token
    ''' lines are ignored.
    ''' </summary>
    Private Sub update_vpn_table()
        Dim cmd As OleDbCommand
        Dim intdevnum As Integer
        Dim r As OleDbDataReader
        Dim srarry() As String

        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        r = cmd.ExecuteReader()
        If r.HasRows Then
            r.Read()
            intdevnum = r(0)
        End If
        r.Close()
        ' The token layout decides the branch, so the same spacing rule as in the other routines
        ' applies.
        srarry = Split(query_rec)

        If UBound(srarry) > 0 Then
            ' The sub-command ElseIf chain below is reached only with two or three tokens, since
            ' lines with four or more always enter this branch.
            If UBound(srarry) >= 3 Then
                ' 'crypto isakmp key cisco address 10.0.0.1
                If srarry(0) = "crypto" And srarry(1) = "isakmp" And srarry(2) = "policy" Then
                    ' Routerdemo(config)#crypto isakmp policy 10  ' policy number case
                    int_cryptopolicyno = srarry(3)
                    ' A policy already recorded for the device is not inserted again, so repeating
                    ' "crypto isakmp policy 10" only makes policy 10 current for the following
                    ' sub-commands.
                    If check_cryptopolicy_exists(intdevnum, int_cryptopolicyno) = False Then
                        cmd = New OleDbCommand("insert into tbl_vpninfo(dev_ref,crypto_policyno) values(" & intdevnum & "," & int_cryptopolicyno & ")", con)
                        cmd.ExecuteNonQuery()
                    End If
                ElseIf srarry(0) = "crypto" And srarry(1) = "isakmp" And srarry(2) = "key" Then
                    ' pre-share key 
                    If check_crypto_dataexists(intdevnum) = False Then
                        ' For "crypto isakmp key K address A", srarry(3) is K and srarry(5) is A,
                        ' so the line needs six tokens.
                        cmd = New OleDbCommand("insert into tbl_vpninfo(dev_ref,crypto_presharekey,crypto_peeraddress) values(" & intdevnum & ",?,?)", con)
                        cmd.Parameters.AddWithValue("@crypto_presharekey", srarry(3))
                        cmd.Parameters.AddWithValue("@crypto_peeraddress", srarry(5))
                        cmd.ExecuteNonQuery()
                    Else
                        ' check_crypto_dataexists counts any tbl_vpninfo row of the device,
                        ' including policy rows. Once a policy exists, the key and peer are
                        ' therefore written into every row of the device instead of a new row.
                        cmd = New OleDbCommand("update tbl_vpninfo set crypto_presharekey=?, crypto_peeraddress=? where dev_ref=" & intdevnum, con)
                        cmd.Parameters.AddWithValue("@crypto_presharekey", srarry(3))
                        cmd.Parameters.AddWithValue("@crypto_peeraddress", srarry(5))
                        cmd.ExecuteNonQuery()
                    End If
                End If

            ElseIf srarry(0) = "authentication" Then
                ' Sub-commands apply to the row of the policy last set by a "crypto isakmp policy"
                ' line, held in int_cryptopolicyno; if no such row exists for the device, the
                ' update changes nothing.
                cmd = New OleDbCommand("update tbl_vpninfo set crypto_authentication=? where dev_ref=" & intdevnum & " and crypto_policyno=" & int_cryptopolicyno, con)
                cmd.Parameters.AddWithValue("@crypto_authentication", srarry(1))
                cmd.ExecuteNonQuery()
            ElseIf srarry(0) = "encryption" Then
                cmd = New OleDbCommand("update tbl_vpninfo set crypto_encryption=? where dev_ref=" & intdevnum & " and crypto_policyno=" & int_cryptopolicyno, con)
                cmd.Parameters.AddWithValue("@crypto_encryption", srarry(1))
                cmd.ExecuteNonQuery()
            ElseIf srarry(0) = "hash" Then
                cmd = New OleDbCommand("update tbl_vpninfo set crypto_hash=? where dev_ref=" & intdevnum & " and crypto_policyno=" & int_cryptopolicyno, con)
                cmd.Parameters.AddWithValue("@crypto_hash", srarry(1))
                cmd.ExecuteNonQuery()
            ElseIf srarry(0) = "group" Then
                cmd = New OleDbCommand("update tbl_vpninfo set crypto_group =? where dev_ref=" & intdevnum & " and crypto_policyno=" & int_cryptopolicyno, con)
                cmd.Parameters.AddWithValue("@crypto_group", srarry(1))
                cmd.ExecuteNonQuery()
            ElseIf srarry(0) = "lifetime" Then
                ' E.g. "lifetime 86400" stores "86400" in crypto_lifetime; tokens after srarry(1)
                ' are ignored.
                cmd = New OleDbCommand("update tbl_vpninfo set crypto_lifetime = ? where dev_ref=" & intdevnum & " and crypto_policyno=" & int_cryptopolicyno, con)
                cmd.Parameters.AddWithValue("@crypto_lifetime", srarry(1))
                cmd.ExecuteNonQuery()
            End If  ' check if ubound fr updatiing is less than 3

        End If ' for all possible commands
    End Sub
    ''' <summary>
    ''' True when the device has any row in tbl_vpninfo, policy rows included.
    ''' </summary>
    Private Function check_crypto_dataexists(ByVal intdevnum As Integer) As Boolean
        Dim cmd As OleDbCommand
        Dim r As OleDbDataReader
        cmd = New OleDbCommand("select * from tbl_vpninfo where dev_ref=" & intdevnum, con)
        r = cmd.ExecuteReader()
        If r.HasRows Then
            check_crypto_dataexists = True
        Else
            check_crypto_dataexists = False
        End If
        r.Close()
    End Function
    ''' <summary>
    ''' True when the device already has a row for this policy number; both values are concatenated
    ''' into the SQL as numbers.
    ''' </summary>
    Private Function check_cryptopolicy_exists(ByVal devnum As Integer, ByVal intpolicyno As Integer) As Boolean
        Dim cmd As OleDbCommand
        Dim r As OleDbDataReader

        cmd = New OleDbCommand("select * from tbl_vpninfo where crypto_policyno=" & intpolicyno & " and dev_ref=" & devnum, con)
        r = cmd.ExecuteReader()
        If r.HasRows Then
            check_cryptopolicy_exists = True
        Else
            check_cryptopolicy_exists = False
        End If
        r.Close()
    End Function

#End Region

#Region "Hsrp Table"

    ''' <summary>
    ''' Stores "standby" lines for the current interface_type, keyed by device, interface and group
    ''' number srarry(1). For each of ip, preempt, priority and delay, a missing interface row and a
    ''' missing group row both lead to the same insert, and only an existing group row is updated.
    ''' The net effect is one row per device, interface and group.
    ''' </summary>
    Private Sub procto_update_hsrptable()
        'this function update hsrp details for all the devices
        Dim cmd As OleDbCommand
        Dim intdevnum As Integer = 0
        Dim r As OleDbDataReader
        Dim srarry() As String
        Dim strhsrpmac As String = ""
        Dim crm As Boolean = True

        ' for hsrp macaddress creation
        Dim strmac_mid As String = "00A0.c914."   'first 7 digits is fixed
        ' The virtual MAC is the fixed prefix followed by whatever CreateMacAddr returns. It is
        ' built on every call but used only by the ip branch, and each ip line stores a fresh one.
        strmac_mid = strmac_mid + CreateMacAddr()    'this creats last 4 digit of  mac aaddress

        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        r = cmd.ExecuteReader()
        If r.HasRows Then
            r.Read()
            intdevnum = r(0)
        End If
        r.Close()
        srarry = Split(query_rec)

        If UBound(srarry) > 1 Then
            'Lab-R(config-if)#standby 1 ip 10.5.5.2()->applycase()->sw11(config-if)#do sh hsrp
            If srarry(2) = "ip" And UBound(srarry) = 3 Then  ' this is hsrp ip address command 
                ' Despite its name, this check is per interface: it matches rows for this device
                ' whose interface_name equals interface_type.
                If check_hsrpinfo_existsfordevice(intdevnum, interface_type) = False Then
                    cmd = New OleDbCommand("insert into tbl_hsrpinfo(ref_dev,standby_ip,standby_grpno,interface_name,virtual_macaddr) values(" & intdevnum _
                    & ",?,?,?,?)", con)
                    cmd.Parameters.AddWithValue("@standby_ip", srarry(3))
                    cmd.Parameters.AddWithValue("@standby_grpno", srarry(1))
                    cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                    cmd.Parameters.AddWithValue("@virtual_macaddr", strmac_mid)
                    cmd.ExecuteNonQuery()
                ElseIf check_hsrpinfo_existsfordevice(intdevnum, interface_type) = True Then
                    ' hsrp is configured on device in some other interface
                    If check_hsrp_groupexists(intdevnum, CInt(srarry(1)), interface_type) = False Then ' record doesn't exist for group in this interface
                        ' The group check uses CInt(srarry(1)), so a non-numeric group token
                        ' raises an exception before anything is written.
                        cmd = New OleDbCommand("insert into tbl_hsrpinfo(ref_dev,standby_ip,standby_grpno,interface_name,virtual_macaddr) values(" & intdevnum _
                                   & ",?,?,?,?)", con)
                        cmd.Parameters.AddWithValue("@standby_ip", srarry(3))
                        cmd.Parameters.AddWithValue("@standby_grpno", srarry(1))
                        cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                        cmd.Parameters.AddWithValue("@virtual_macaddr", strmac_mid)
                        cmd.ExecuteNonQuery()
                    ElseIf check_hsrp_groupexists(intdevnum, CInt(srarry(1)), interface_type) = True Then
                        'update existing hsrp grp with ip address,group grp no
                        cmd = New OleDbCommand("update tbl_hsrpinfo set standby_ip=?, virtual_macaddr=? where ref_dev=" & intdevnum _
                                               & " and interface_name=? and standby_grpno=?", con)
                        ' Parameters follow the placeholder order in the SQL: standby_ip and
                        ' virtual_macaddr, then the interface and group in the WHERE clause.
                        cmd.Parameters.AddWithValue("@standby_ip", srarry(3))
                        cmd.Parameters.AddWithValue("@virtual_macaddr", strmac_mid)
                        cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                        cmd.Parameters.AddWithValue("@standby_grpno", srarry(1))
                        cmd.ExecuteNonQuery()
                    End If

                End If  ' device exists check Check ends
                'Lab-R(config-if)#standby 1 preempt -update both name and ip address table-prerequisite complete
            ElseIf srarry(2) = "preempt" Then  ' update both name and ip address tbale
                If check_hsrpinfo_existsfordevice(intdevnum, interface_type) = False Then
                    ' crm is True and is concatenated into the SQL as the text "True". The preempt
                    ' branch has no token-count check, so "standby 1 preempt" and longer forms
                    ' both set it. Rows created here lack standby_ip and a MAC until an ip line
                    ' updates them.
                    cmd = New OleDbCommand("insert into tbl_hsrpinfo(ref_dev,standby_grpno,standby_peempt,interface_name) values(" & intdevnum _
               & ",?," & crm & ",?)", con)
                    cmd.Parameters.AddWithValue("@standby_grpno", srarry(1))
                    cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                    cmd.ExecuteNonQuery()
                ElseIf check_hsrpinfo_existsfordevice(intdevnum, interface_type) = True Then
                    ' hsrp is configured on device in some other interface
                    If check_hsrp_groupexists(intdevnum, CInt(srarry(1)), interface_type) = False Then ' record doesn't exist for group in this interface
                        cmd = New OleDbCommand("insert into tbl_hsrpinfo(ref_dev,standby_grpno,standby_peempt,interface_name) values(" & intdevnum _
                   & ",?," & crm & ",?)", con)
                        cmd.Parameters.AddWithValue("@standby_grpno", srarry(1))
                        cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                        cmd.ExecuteNonQuery()
                    ElseIf check_hsrp_groupexists(intdevnum, CInt(srarry(1)), interface_type) = True Then
                        cmd = New OleDbCommand("update tbl_hsrpinfo set standby_peempt=" & crm & " where ref_dev=" & intdevnum & " and interface_name=? and standby_grpno=?", con)
                        cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                        cmd.Parameters.AddWithValue("@standby_grpno", srarry(1))
                        cmd.ExecuteNonQuery()
                    End If

                End If  ' device existence check ends here
            ElseIf srarry(2) = "priority" And UBound(srarry) = 3 Then  ' update both name and ip address tbale
                If check_hsrpinfo_existsfordevice(intdevnum, interface_type) = False Then
                    ' E.g. "standby 1 priority 110" stores "110" for group 1 on the current
                    ' interface; priority rows created here also lack an address and MAC.
                    cmd = New OleDbCommand("insert into tbl_hsrpinfo(ref_dev,standby_grpno,standby_priority,interface_name) values(" & intdevnum _
                & ",?,?,?)", con)
                    cmd.Parameters.AddWithValue("@standby_grpno", srarry(1))
                    cmd.Parameters.AddWithValue("@standby_priority", srarry(3))
                    cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                    cmd.ExecuteNonQuery()
                ElseIf check_hsrpinfo_existsfordevice(intdevnum, interface_type) = True Then
                    ' hsrp is configured on device in some other interface
                    If check_hsrp_groupexists(intdevnum, CInt(srarry(1)), interface_type) = False Then ' record doesn't exist for group in this interface

                        cmd = New OleDbCommand("insert into tbl_hsrpinfo(ref_dev,standby_grpno,standby_priority,interface_name) values(" & intdevnum _
               & ",?,?,?)", con)
                        cmd.Parameters.AddWithValue("@standby_grpno", srarry(1))
                        cmd.Parameters.AddWithValue("@standby_priority", srarry(3))
                        cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                        cmd.ExecuteNonQuery()
                    ElseIf check_hsrp_groupexists(intdevnum, CInt(srarry(1)), interface_type) = True Then
                        cmd = New OleDbCommand("update tbl_hsrpinfo set standby_priority=? where ref_dev=" & intdevnum & " and interface_name=? and standby_grpno=?", con)
                        cmd.Parameters.AddWithValue("@standby_priority", srarry(3))
                        cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                        cmd.Parameters.AddWithValue("@standby_grpno", srarry(1))
                        cmd.ExecuteNonQuery()
                    End If
                End If
            ElseIf srarry(2) = "delay" And UBound(srarry) = 3 Then  ' update both name and ip address tbale
                ' Same pattern for "standby N delay X", storing srarry(3) in standby_delay; lines
                ' whose keyword matches none of the four are ignored.
                If check_hsrpinfo_existsfordevice(intdevnum, interface_type) = False Then
                    cmd = New OleDbCommand("insert into tbl_hsrpinfo(ref_dev,standby_delay,standby_grpno,interface_name) values(" & intdevnum _
              & ",?,?,?)", con)
                    cmd.Parameters.AddWithValue("@standby_delay", srarry(3))
                    cmd.Parameters.AddWithValue("@standby_grpno", srarry(1))
                    cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                    cmd.ExecuteNonQuery()
                ElseIf check_hsrpinfo_existsfordevice(intdevnum, interface_type) = True Then
                    ' hsrp is configured on device in some other interface
                    If check_hsrp_groupexists(intdevnum, CInt(srarry(1)), interface_type) = False Then ' record doesn't exist for group in this interface

                        cmd = New OleDbCommand("insert into tbl_hsrpinfo(ref_dev,standby_delay,standby_grpno,interface_name) values(" & intdevnum _
              & ",?,?,?)", con)
                        cmd.Parameters.AddWithValue("@standby_delay", srarry(3))
                        cmd.Parameters.AddWithValue("@standby_grpno", srarry(1))
                        cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                        cmd.ExecuteNonQuery()
                    ElseIf check_hsrp_groupexists(intdevnum, CInt(srarry(1)), interface_type) = True Then
                        cmd = New OleDbCommand("update tbl_hsrpinfo set standby_delay=? where ref_dev=" & intdevnum & " and interface_name=? and standby_grpno=?", con)
                        cmd.Parameters.AddWithValue("@standby_delay", srarry(3))
                        cmd.Parameters.AddWithValue("@interface_name", If(interface_type, ""))
                        cmd.Parameters.AddWithValue("@standby_grpno", srarry(1))
                        cmd.ExecuteNonQuery()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the device has any HSRP row on interface strintname; a Nothing name is
    ''' bound as an empty string.
    ''' </summary>
    Private Function check_hsrpinfo_existsfordevice(ByVal intdev_num As Integer, ByVal strintname As String) As Boolean
        'this function checks if hsrp is configured on device or not
        Dim cmd As OleDbCommand
        Dim r As OleDbDataReader

        cmd = New OleDbCommand("select * from tbl_hsrpinfo where interface_name=? and ref_dev=" & intdev_num, con)
        cmd.Parameters.AddWithValue("@interface_name", If(strintname, ""))
        r = cmd.ExecuteReader()
        If r.HasRows Then
            check_hsrpinfo_existsfordevice = True
        Else
            check_hsrpinfo_existsfordevice = False
        End If
        r.Close()
    End Function
    ''' <summary>
    ''' Returns True when the device has a row for this group on interface strintname; the group
    ''' number is spliced into the SQL and the interface is bound as a parameter.
    ''' </summary>
    Private Function check_hsrp_groupexists(ByVal intdev_num As Integer, ByVal intgrpno As Integer, ByVal strintname As String) As Boolean
        'this function checks if hsrp is configured in that indiviual grp 
        Dim cmd As OleDbCommand
        Dim r As OleDbDataReader

        cmd = New OleDbCommand("select * from tbl_hsrpinfo where interface_name=? and ref_dev=" & intdev_num _
                               & " and standby_grpno=" & intgrpno, con)
        cmd.Parameters.AddWithValue("@interface_name", If(strintname, ""))
        r = cmd.ExecuteReader()
        If r.HasRows Then
            check_hsrp_groupexists = True
        Else
            check_hsrp_groupexists = False
        End If
        r.Close()
    End Function
#End Region

End Module
