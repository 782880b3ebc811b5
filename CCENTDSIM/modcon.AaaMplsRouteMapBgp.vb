' Records the simulator's parsed configuration commands in an OLE DB database, with one routine
' per command family: AAA and user settings, MPLS interface settings, route-map entries and their
' match/set clauses, BGP local preference, and clearing or shutting down BGP neighbors. Each
' routine first turns the current device (deviceused) into a numeric key, either from a device
' table or from findbgpnegdevid. It then splits the command line on single spaces and picks values
' by their token position. All routines share the open connection con and module values such as
' scmds, prompt, interface_type and routmapname, so the caller must set these for the current line
' before calling. Several writes look up a row first and then either update it or insert one keyed
' on the device number.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports CiscoConfProfCCENTDemo
Partial Module modcon

    ''' <summary>
    ''' Returns True when tbl_hsrpinfo already has a row for this interface on device intdev_num. A
    ''' Nothing name is searched as an empty string. The device number is joined into the SQL text,
    ''' while the name is bound as a parameter.
    ''' </summary>
    Private Function check_hsrpinfo_existsfordevice1(ByVal intdev_num As Integer, ByVal strintname As String) As Boolean

        Dim query As String
        query = "select * from tbl_hsrpinfo  where interface_name=? and ref_dev=" & intdev_num
        Dim cmd As New OleDbCommand(query, con)
        cmd.Parameters.AddWithValue("?", If(strintname, ""))
        Dim rdid As OleDbDataReader = cmd.ExecuteReader()

        If rdid.HasRows Then
            check_hsrpinfo_existsfordevice1 = True
        Else
            check_hsrpinfo_existsfordevice1 = False
        End If
        rdid.Close()


    End Function

    ''' <summary>
    ''' Keeps a single aaaservtbl row per device. Each recognised AAA or username command updates
    ''' that row if it exists, or inserts it with only the columns the command supplies. The branch
    ''' is chosen from scmds, but the stored values come from query_rec split on spaces, so both
    ''' must describe the same command line.
    ''' </summary>
    Private Sub procto_update_aaaservtable()
        Dim cmd As OleDbCommand

        Dim ref_num As Integer = 0


        ' The device key is the first column of the row whose dev_name equals deviceused. If no
        ' row matches, ref_num stays 0 and the writes below use device 0.
        Dim qrystr As String = "SELECT * from " & rdevtble & " where dev_name = ? "

        cmd = New OleDbCommand(qrystr, con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))

        Dim rid As OleDbDataReader = cmd.ExecuteReader()

        If rid.HasRows Then
            rid.Read()
            ref_num = rid.Item(0)
        End If
        rid.Close()


        Dim mss() As String
        ' Splitting on a single space means two adjacent spaces give an empty token and shift
        ' every later position, so the fixed indices below assume single spacing.
        mss = Split(query_rec, " ")

        ' At least two tokens are required; a one-word line changes nothing.
        If UBound(mss) > 0 Then

            If scmds(0) = "aaa" And scmds(1) = "new-model" Then

                qrystr = "select * from aaaservtbl where dev_no=" & ref_num
                cmd = New OleDbCommand(qrystr, con)
                Dim rid3 As OleDbDataReader = cmd.ExecuteReader()
                If rid3.HasRows Then
                    cmd = New OleDbCommand("update aaaservtbl set aaanewmodel=true where dev_no=" & ref_num, con)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,aaanewmodel) values(" & ref_num & "," & True & ")", con)
                    cmd.ExecuteNonQuery()
                End If
                rid3.Close()

            ElseIf scmds(0) = "tacacs-server" And scmds(1) = "host" Then
                qrystr = "select * from aaaservtbl where dev_no=" & ref_num
                cmd = New OleDbCommand(qrystr, con)
                Dim rid3 As OleDbDataReader = cmd.ExecuteReader()
                If rid3.HasRows Then
                    cmd = New OleDbCommand("update aaaservtbl set tacacshost=?,tacacskey=? where dev_no=" & ref_num, con)
                    cmd.Parameters.AddWithValue("?", mss(2))
                    cmd.Parameters.AddWithValue("?", mss(4))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,tacacshost,tacacskey) values(" & ref_num & ",?,?)", con)
                    cmd.Parameters.AddWithValue("?", mss(2))
                    cmd.Parameters.AddWithValue("?", mss(4))
                    cmd.ExecuteNonQuery()
                End If
                rid3.Close()
            ElseIf scmds(0) = "aaa" And scmds(1) = "authentication" Then
                ' Only the fourth token is stored: for "aaa authentication login default local"
                ' that is "default".
                qrystr = "select * from aaaservtbl where dev_no=" & ref_num
                cmd = New OleDbCommand(qrystr, con)
                Dim rid3 As OleDbDataReader = cmd.ExecuteReader()
                If rid3.HasRows Then
                    cmd = New OleDbCommand("update aaaservtbl set aaaauthen=? where dev_no=" & ref_num, con)
                    cmd.Parameters.AddWithValue("?", mss(3))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,aaaauthen) values(" & ref_num & ",?)", con)
                    cmd.Parameters.AddWithValue("?", mss(3))
                    cmd.ExecuteNonQuery()
                End If
                rid3.Close()
            ElseIf scmds(0) = "aaa" And scmds(1) = "authorization" Then
                qrystr = "select * from aaaservtbl where dev_no=" & ref_num
                cmd = New OleDbCommand(qrystr, con)
                Dim rid3 As OleDbDataReader = cmd.ExecuteReader()
                If rid3.HasRows Then
                    cmd = New OleDbCommand("update aaaservtbl set aaaauthor=? where dev_no=" & ref_num, con)
                    cmd.Parameters.AddWithValue("?", mss(3))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,aaaauthor) values(" & ref_num & ",?)", con)
                    cmd.Parameters.AddWithValue("?", mss(3))
                    cmd.ExecuteNonQuery()
                End If
                rid3.Close()
            ElseIf scmds(0) = "username" And scmds(2) = "privilege" Then
                ' For "username admin privilege 15 password pw1", user_name is mss(1)=admin,
                ' previlege is mss(3)=15 and user_pass is mss(5)=pw1. Because each device has one
                ' row, a later username line replaces the earlier one.
                qrystr = "select * from aaaservtbl where dev_no=" & ref_num
                cmd = New OleDbCommand(qrystr, con)
                Dim rid3 As OleDbDataReader = cmd.ExecuteReader()
                If rid3.HasRows Then
                    cmd = New OleDbCommand("update aaaservtbl set user_name=?,user_pass=?,previlege=? where dev_no=" & ref_num, con)
                    cmd.Parameters.AddWithValue("?", mss(1))
                    cmd.Parameters.AddWithValue("?", mss(5))
                    cmd.Parameters.AddWithValue("?", mss(3))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into aaaservtbl(dev_no,user_name,user_pass,previlege) values(" & ref_num & ",?,?,?)", con)
                    cmd.Parameters.AddWithValue("?", mss(1))
                    cmd.Parameters.AddWithValue("?", mss(5))
                    cmd.Parameters.AddWithValue("?", mss(3))
                    cmd.ExecuteNonQuery()
                End If
                rid3.Close()
            End If

        End If
    End Sub



    ''' <summary>
    ''' Records MPLS settings per interface in MPLS_prot_det, keyed by device number and interface
    ''' name, and uses checkintnamefordevexists to choose between update and insert. "mpls ip"
    ''' applies to the current interface interface_type. "mpls label protocol" applies to the
    ''' current interface in interface mode, or to every interface of the device in global mode.
    ''' </summary>
    Private Sub procto_update_mplstable()
        Dim cmd As OleDbCommand

        Dim ref_num As Integer = 0

        Dim ifname As String = ""


        Dim qrystr As String = "SELECT * from " & rdevtble & " where dev_name = ? "

        cmd = New OleDbCommand(qrystr, con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))

        Dim rid As OleDbDataReader = cmd.ExecuteReader()

        If rid.HasRows Then
            rid.Read()
            ref_num = rid.Item(0)
        End If
        rid.Close()


        Dim mss() As String
        mss = Split(query_rec, " ")

        ' Same two-token minimum as the AAA routine; shorter lines are ignored.
        If UBound(mss) > 0 Then
            If scmds(0) = "mpls" And scmds(1) = "ip" Then

                ' Both outcomes append the same echo line (device name, prompt, interface and
                ' "#mpls ip") to the console text strconsoleres1.
                If checkintnamefordevexists(ref_num, interface_type) = False Then
                    cmd = New OleDbCommand("insert into MPLS_prot_det(dev_num,interface_name,mplsen) values(" & ref_num & "," & "?," & True & ")", con)
                    cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                    cmd.ExecuteNonQuery()
                    strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & interface_type & "#mpls ip"
                Else
                    cmd = New OleDbCommand("update MPLS_prot_det set mplsen=true where interface_name=? and dev_num=" & ref_num, con)
                    cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                    cmd.ExecuteNonQuery()
                    strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & interface_type & "#mpls ip"
                End If

            ElseIf scmds(0) = "mpls" And mss(1) = "label" And prompt = "(config-if)#" Then
                ' Interface mode only. The protocol is the fourth token of scmds, e.g. "ldp" in
                ' "mpls label protocol ldp". This branch tests mss(1), not scmds(1), for "label".
                If checkintnamefordevexists(ref_num, interface_type) = False Then
                    cmd = New OleDbCommand("insert into MPLS_prot_det(dev_num,interface_name,mpls_protocol) values(" & ref_num & "," & "?," & "?" & ")", con)
                    cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                    cmd.Parameters.AddWithValue("?", If(scmds(3), ""))
                    cmd.ExecuteNonQuery()
                Else
                    ' OLE DB parameters are positional, so the protocol is added before the
                    ' interface name to match the order of the ? marks.
                    cmd = New OleDbCommand("update MPLS_prot_det set mpls_protocol =? where interface_name=? and dev_num=" & ref_num, con)
                    cmd.Parameters.AddWithValue("?", If(scmds(3), ""))
                    cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                    cmd.ExecuteNonQuery()
                End If

            ElseIf scmds(0) = "mpls" And scmds(1) = "label" And prompt = "(config)#" Then

                ' Global mode: every int_name listed for this device in riptbl gets the same
                ' protocol. Each interface is inserted or updated in turn while the reader stays
                ' open.
                qrystr = "select int_name from " & riptbl & " where ref=" & ref_num
                cmd = New OleDbCommand(qrystr, con)
                Dim reader As OleDbDataReader = cmd.ExecuteReader()
                Do While reader.Read()
                    ifname = reader.Item(0)
                    If checkintnamefordevexists(ref_num, ifname) = False Then
                        cmd = New OleDbCommand("insert into MPLS_prot_det(dev_num,interface_name,mpls_protocol) values(" & ref_num & "," & "?," & "?" & ")", con)
                        cmd.Parameters.AddWithValue("?", If(ifname, ""))
                        cmd.Parameters.AddWithValue("?", If(scmds(3), ""))
                        cmd.ExecuteNonQuery()
                    Else
                        cmd = New OleDbCommand("update MPLS_prot_det set mpls_protocol =? where interface_name=? and dev_num=" & ref_num, con)
                        cmd.Parameters.AddWithValue("?", If(scmds(3), ""))
                        cmd.Parameters.AddWithValue("?", If(ifname, ""))
                        cmd.ExecuteNonQuery()
                    End If
                Loop
                reader.Close()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True when MPLS_prot_det has a row for this interface name and device. A Nothing name
    ''' is matched as an empty string.
    ''' </summary>
    Private Function checkintnamefordevexists(ByVal intdev_num As Integer, ByVal strintname As String) As Boolean

        Dim query As String
        query = "select * from MPLS_prot_det  where interface_name=? and dev_num=" & intdev_num
        Dim cmd As New OleDbCommand(query, con)
        cmd.Parameters.AddWithValue("?", If(strintname, ""))
        Dim rdid As OleDbDataReader = cmd.ExecuteReader()

        If rdid.HasRows Then
            checkintnamefordevexists = True
        Else
            checkintnamefordevexists = False
        End If
        rdid.Close()


    End Function
    ''' <summary>
    ''' Adds a route-map entry from "route-map NAME ACTION SEQ". For example, "route-map RM1 permit
    ''' 10" stores name RM1, seq_num 10 and permit True. Only the exact token "permit" gives True;
    ''' "deny" or any other value stores False. A new row is inserted each time, with no check for
    ''' an existing name and sequence.
    ''' </summary>
    Private Sub procto_update_routmaptbl(ByVal qrec As String)
        Dim permit As Boolean
        Dim cmd As OleDbCommand
        Dim refnum As Integer = findbgpnegdevid(deviceused)

        Dim mss() As String
        mss = Split(qrec, " ")

        If UBound(mss) > 0 Then
            If mss(0) = "route-map" Then
                If mss(2) = "permit" Then

                    permit = True
                Else
                    permit = False
                End If

                cmd = New OleDbCommand("insert into rout_map_tbl(routmap_name,seq_num,permit,ref) values(?,?," & permit & "," & refnum & ")", con)
                cmd.Parameters.AddWithValue("?", mss(1))
                cmd.Parameters.AddWithValue("?", mss(3))


                cmd.ExecuteNonQuery()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Applies a match or set clause to the route map named by routmapname, which must already hold
    ''' the map opened by the preceding route-map line. The update hits every row with that name on
    ''' this device, so every sequence number of the map gets the same value. If no row exists,
    ''' nothing changes.
    ''' </summary>
    Private Sub proctoupdate_routmap_match(ByVal qrec As String)
        Dim cmd As OleDbCommand
        Dim refnum As Integer = findbgpnegdevid(deviceused)
        Dim mss() As String
        mss = Split(qrec, " ")
        If UBound(mss) > 0 Then


            ' VB And evaluates every operand, so this first test reads mss(2) even for other
            ' commands, and any line reaching it needs at least three tokens. For example, "match
            ' ip address 101" stores "101" in acclist_num.
            If mss(0) = "match" And mss(1) = "ip" And mss(2) = "address" Then
                cmd = New OleDbCommand("update rout_map_tbl set acclist_num=? where routmap_name=? and ref=" & refnum, con)
                cmd.Parameters.AddWithValue("?", mss(3))
                cmd.Parameters.AddWithValue("?", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            ElseIf mss(0) = "match" And mss(1) = "metric" Then
                cmd = New OleDbCommand("update rout_map_tbl set metric=? where routmap_name=? and ref=" & refnum, con)
                cmd.Parameters.AddWithValue("?", mss(2))
                cmd.Parameters.AddWithValue("?", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            ElseIf mss(0) = "match" And mss(1) = "ip" And mss(2) = "next-hop" Then

                cmd = New OleDbCommand("update rout_map_tbl set nexthop_ipadd=? where routmap_name=? and ref=" & refnum, con)
                cmd.Parameters.AddWithValue("?", mss(3))
                cmd.Parameters.AddWithValue("?", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            ElseIf mss(0) = "match" And mss(1) = "interface" Then
                cmd = New OleDbCommand("update rout_map_tbl set int_name=? where routmap_name=? and ref=" & refnum, con)
                cmd.Parameters.AddWithValue("?", mss(2))
                cmd.Parameters.AddWithValue("?", If(routmapname, ""))
                cmd.ExecuteNonQuery()

            ElseIf mss(0) = "set" And mss(1) = "interface" Then
                cmd = New OleDbCommand("update rout_map_tbl set intname_set=? where routmap_name=? and ref=" & refnum, con)
                cmd.Parameters.AddWithValue("?", mss(2))
                cmd.Parameters.AddWithValue("?", If(routmapname, ""))
                cmd.ExecuteNonQuery()

            ElseIf mss(0) = "set" And mss(1) = "ip" And mss(2) = "next-hop" Then

                cmd = New OleDbCommand("update rout_map_tbl set nexthop_ipaddset=? where routmap_name=? and ref=" & refnum, con)
                cmd.Parameters.AddWithValue("?", mss(3))
                cmd.Parameters.AddWithValue("?", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            ElseIf mss(0) = "set" And mss(1) = "metric" Then
                cmd = New OleDbCommand("update rout_map_tbl set metric_set=? where routmap_name=? and ref=" & refnum, con)
                cmd.Parameters.AddWithValue("?", mss(2))
                cmd.Parameters.AddWithValue("?", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            ElseIf mss(0) = "set" And mss(1) = "weight" Then
                cmd = New OleDbCommand("update rout_map_tbl set weight_set=? where routmap_name=? and ref=" & refnum, con)
                cmd.Parameters.AddWithValue("?", mss(2))
                cmd.Parameters.AddWithValue("?", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            ElseIf mss(0) = "set" And mss(1) = "local-preference" Then
                ' Values are stored as raw token text: "set local-preference 200" puts "200" into
                ' localpref_set.
                cmd = New OleDbCommand("update rout_map_tbl set localpref_set=? where routmap_name=? and ref=" & refnum, con)
                cmd.Parameters.AddWithValue("?", mss(2))
                cmd.Parameters.AddWithValue("?", If(routmapname, ""))
                cmd.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets local_pref on this device's BGP rows (nw_protocol 'b') in bgpiptbl from the fourth
    ''' token, so "bgp default local-preference 150" gives 150. The leading tokens are not checked
    ''' here, so only that command should be routed in. Fewer than four tokens raise an index error.
    ''' </summary>
    Private Sub proc_to_updatebgptbl(ByVal qrec As String)
        Dim cmd As OleDbCommand
        Dim refnum As Integer = findbgpnegdevid(deviceused)

        Dim mss() As String
        mss = Split(qrec, " ")
        If UBound(mss) > 0 Then
            cmd = New OleDbCommand("update " & bgpiptbl & " set local_pref=? where ref=" & refnum & " and nw_protocol='b'", con)
            cmd.Parameters.AddWithValue("?", mss(3))
            cmd.ExecuteNonQuery()
        End If

    End Sub

    ''' <summary>
    ''' Clears BGP neighbors from bgp_negtbl, but only when aut_sysnum equals the device's stored
    ''' BGP AS number. A fourth token of "*" (as in "clear ip bgp *") removes every neighbor of the
    ''' device. Any other value removes only the neighbor with that IP.
    ''' </summary>
    Private Sub proc_to_resetneighbor(ByVal qrec As String)

        Dim ref_num As Integer = findbgpnegdevid(deviceused)

        Dim cmd As OleDbCommand

        cmd = New OleDbCommand("select as_number from " & bgpiptbl & " where nw_protocol='b' and ref=" & ref_num, con)
        Dim ridid As OleDbDataReader = cmd.ExecuteReader()
        ' Stays 0 when the device has no BGP row, so the comparison below then passes only if
        ' aut_sysnum is also 0.
        Dim as_num As Long

        If ridid.HasRows Then
            ridid.Read()
            as_num = ridid.Item(0)
        End If
        ridid.Close()

        Dim mss() As String
        mss = Split(qrec, " ")
        If UBound(mss) > 0 Then
            If aut_sysnum = as_num Then
                If mss(3) = "*" Then
                    cmd = New OleDbCommand("delete * from bgp_negtbl where ref=" & ref_num, con)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("delete from bgp_negtbl where neg_ip=? and ref=" & ref_num, con)
                    cmd.Parameters.AddWithValue("?", mss(3))
                    cmd.ExecuteNonQuery()

                End If
            Else
                ' On a mismatch nothing is deleted, and the caller reads the message from
                ' response.
                response = "Check the autonomous system number of this device"
                Exit Sub
            End If
        End If


    End Sub

    Private Sub proc_to_disneighbor(ByVal qrec As String)
        Dim cmd As OleDbCommand
        Dim refnum As Integer
        Dim qrystr As String
        Dim rid3 As OleDbDataReader

        ' Here the device key is the first column of the bgpdevtbl row for deviceused, and it
        ' stays 0 when no row matches.
        qrystr = "SELECT * from " & bgpdevtbl & " where dev_name = ? "

        cmd = New OleDbCommand(qrystr, con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))

        rid3 = cmd.ExecuteReader()

        If rid3.HasRows Then
            rid3.Read()
            refnum = rid3.Item(0)
        End If
        rid3.Close()

        Dim flg As Integer
        Dim res As String
        Dim mss() As String
        mss = Split(qrec, " ")

        If UBound(mss) > 0 Then
            ' InStr is 1-based and returns 0 when there is no dot, so any positive value selects
            ' the IP path.
            flg = InStr(mss(1), ".")
            If flg > 0 Then
                res = checkbgpnegipexists(mss(1), refnum)
                ' The neighbor must exist, meaning checkbgpnegipexists returns a non-empty value
                ' other than "UA". Otherwise response is set and nothing changes.
                If res <> "" And res <> "UA" Then
                    cmd = New OleDbCommand("update bgp_negtbl set shutdown=1 where ref=" & refnum & " and neg_ip=?", con)
                    cmd.Parameters.AddWithValue("?", mss(1))
                    cmd.ExecuteNonQuery()
                Else
                    response = "Neighbor ip doesn' match"
                    Exit Sub
                End If
            Else

                cmd = New OleDbCommand("select * from bgp_negtbl where peer_grpname=? and ref=" & refnum, con)
                cmd.Parameters.AddWithValue("?", mss(1))
                rid3 = cmd.ExecuteReader()
                ' All rows of the peer group are shut down in one statement. If the group has no
                ' rows on this device, response reports it instead. The lookup reader is closed
                ' first in both branches.
                If rid3.HasRows Then
                    rid3.Close()
                    cmd = New OleDbCommand("update bgp_negtbl set shutdown=1 where ref=" & refnum & " and peer_grpname=?", con)
                    cmd.Parameters.AddWithValue("?", mss(1))
                    cmd.ExecuteNonQuery()
                Else
                    rid3.Close()
                    response = "Peer group name doesn't exist"
                    Exit Sub
                End If
            End If
        End If
    End Sub

End Module
