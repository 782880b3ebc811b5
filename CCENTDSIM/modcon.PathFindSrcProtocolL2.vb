' Looks up device, interface and protocol rows through the shared OleDb connection con to decide
' whether a path can leave a source device and reach the next hop. checkfor_srcprotocol fills the
' module-level src_prot and rout_tabl. l2_routechecking then branches on src_prot to read
' layer-two flags. For serial links it compares their encapsulation and LMI type with the
' destination interface, found through des_ip. route_subnetcall1 and interfaceup_check test the
' next hop named by next_hop_devid, and inoutboundcheckfornamedaclist evaluates the first named
' access list. Most lookups read only the first row and leave a default when nothing matches.
Imports System.Data.OleDb

Partial Friend Module modcon



    ''' <summary>
    ''' Returns True when the source IP, masked with its own mask from riptbl, gives the same dotted
    ''' network as nextdevip masked with the next-hop device's mask. It also returns True when
    ''' nextdevip is empty or one of the placeholders "Unassigned", "UA" or "NA".
    ''' </summary>
    Private Function route_subnetcall1(ByVal nextdevip As String, ByVal srcdevip As String) As Boolean
        Dim addr, srcsubnadd1 As String
        Dim addrsubn, srcsubnadd As String
        Dim nethop As Boolean
        Dim k As Integer
        Dim cmd As OleDbCommand
        Dim i As Integer
        Dim read As OleDbDataReader
        Dim devname As String = ""
        Dim maskadddec As String
        Dim srcdevipmask As String = ""
        Dim ip, ip1 As String
        Dim ipsplit(), ipmasksplit(), srcsplit(), src1split() As String
        ' The device is chosen by the module-level next_hop_devid, not by nextdevip. If no Device
        ' row matches, devname stays "" when the mask is fetched.
        cmd = New OleDbCommand("select Device_Name from Device where dev_index=" & next_hop_devid, con)
        read = cmd.ExecuteReader
        If read.HasRows Then
            read.Read()
            devname = read(0)
        End If
        read.Close()


        maskadddec = functo_ret_switchmaskaddress(devname)

        cmd = New OleDbCommand("select mask from " & riptbl & " where ip=?", con)
        cmd.Parameters.AddWithValue("?", If(srcdevip, ""))
        read = cmd.ExecuteReader
        If read.HasRows Then
            read.Read()
            srcdevipmask = read(0)

        End If
        read.Close()
        If nextdevip <> "" And nextdevip <> "Unassigned" And nextdevip <> "UA" And nextdevip <> "NA" Then
            ipsplit = Split(nextdevip, ".")
            ipmasksplit = Split(maskadddec, ".")
            addr = ipsplit(0) And ipmasksplit(0)
            For i = 1 To 3
                addr = addr & "." & (ipsplit(i) And ipmasksplit(i))
            Next i
            srcsplit = Split(srcdevip, ".")
            src1split = Split(srcdevipmask, ".")
            ip1 = srcsplit(0) And src1split(0)
            For j = 1 To 3
                ip1 = ip1 & "." & (srcsplit(j) And src1split(j))
            Next j
            k = StrComp(ip1, addr, vbTextCompare)

        Else
            ' Placeholder or empty next-hop addresses count as being on the same network.
            k = 0
        End If


        If k = 0 Then
            nethop = True
        Else
            nethop = False
        End If
        Return nethop

    End Function


    ''' <summary>
    ''' Reports whether the next-hop interface is up. For any next_hop_devid other than 2 it reads
    ''' int_status for ip_add from riptbl. For device index 2 it defers to
    ''' functo_ret_switch_interfacestate with that device's name. With no matching row the result
    ''' stays False.
    ''' </summary>
    Public Function interfaceup_check(ByVal ip_add As String) As Boolean
        Dim cmd As OleDbCommand
        Dim read As OleDbDataReader
        Dim int_stat As Boolean
        ' Starts as deviceused, so if the Device lookup finds no row, the switch state is asked
        ' for the current device instead.
        Dim devname As String = deviceused
        If next_hop_devid <> 2 Then
            cmd = New OleDbCommand("SELECT int_status from " & riptbl & " where ip = ? ", con)
            cmd.Parameters.AddWithValue("?", If(ip_add, ""))
            read = cmd.ExecuteReader()
            If read.HasRows Then
                read.Read()
                int_stat = read(0)
            End If
            read.Close()

        ElseIf next_hop_devid = 2 Then
            cmd = New OleDbCommand("select Device_Name from device where dev_index=" & next_hop_devid, con)
            read = cmd.ExecuteReader
            If read.HasRows Then
                read.Read()
                devname = read(0)
            End If
            int_stat = functo_ret_switch_interfacestate(devname)
            read.Close()

        End If
        Return int_stat
    End Function

    ''' <summary>
    ''' Returns "&lt;continue&gt;#&lt;AS number&gt;", for example "True#0" or "False#100". The
    ''' Boolean part is True when the layer-two link may be crossed. The number is filled only on
    ''' the src_prot "e" branch and is 0 otherwise.
    ''' </summary>
    Private Function l2_routechecking(ByVal srcint_ip As String, ByVal strdev As String) As String
        Dim cmd As OleDbCommand
        Dim int_name As String = ""
        Dim dev_name As String = "", checking As String
        Dim read As OleDbDataReader
        Dim frame As Boolean = False
        Dim isdn As Boolean
        Dim discontinue As Boolean = True
        Dim encap_type As String
        Dim lmi_typ, nxt_area_type As String
        Dim cmdtext, CmdTxt As String
        Dim retasnum As Integer
        Dim peer_lmitype As String
        ' "r" reads rdevtble/riptbl and "e" reads eidevtble/eiiptbl. Any other value reads
        ' osdevtble/osiptbl and also stores the area fields into the module-level int_area_num,
        ' int_area_type, con_to_backbone, nxt_int_area_num and nxt_con_to_backbone.
        If src_prot = "r" Then
            CmdTxt = "SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name],[" & riptbl & "].[l2_isdn],[" & riptbl & "].[l2_frame] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? "

            cmdtext = "SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name],[" & riptbl & "].[l2_isdn],[" & riptbl & "].[l2_frame] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? "
            cmd = New OleDbCommand(cmdtext, con)
            cmd.Parameters.AddWithValue("?", If(srcint_ip, ""))
            read = cmd.ExecuteReader()
        ElseIf src_prot = "e" Then
            CmdTxt = "SELECT [" & eidevtble & "].[dev_name],[" & eiiptbl & "].[int_name],[" & eiiptbl & "].[l2_isdn],[" & eiiptbl & "].[l2_frame] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eiiptbl & "].[ip] = ? "
            cmdtext = "SELECT [" & eidevtble & "].[dev_name],[" & eiiptbl & "].[int_name],[" & eiiptbl & "].[l2_isdn],[" & eiiptbl & "].[l2_frame] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eiiptbl & "].[ip] = ? "

            cmd = New OleDbCommand(cmdtext, con)
            cmd.Parameters.AddWithValue("?", If(srcint_ip, ""))
            read = cmd.ExecuteReader()
            retasnum = fetchasnum(strdev)

        Else
            Dim osvarea_num As Boolean
            CmdTxt = "SELECT [" & osdevtble & "].[dev_name],[" & osiptbl & "].[int_name],[" & osiptbl & "].[l2_isdn],[" & osiptbl & "].[l2_frame],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? "

            cmdtext = "SELECT [" & osdevtble & "].[dev_name],[" & osiptbl & "].[int_name],[" & osiptbl & "].[l2_isdn],[" & osiptbl & "].[l2_frame],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? "

            cmd = New OleDbCommand(cmdtext, con)
            cmd.Parameters.AddWithValue("?", If(srcint_ip, ""))
            read = cmd.ExecuteReader()
            If read.HasRows Then
                read.Read()
                int_area_num = read(4)
                int_area_type = read(5)
                con_to_backbone = read(6)
                osvarea_num = read(10)
                nxt_int_area_num = read(7)
                nxt_area_type = read(8)
                nxt_con_to_backbone = read(9)
            End If
            read.Close()

        End If

        ' On the "r" and "e" branches this closes the reader opened above. On the other branch the
        ' reader is already closed, and calling Close again does nothing.
        read.Close()

        ' Reruns the branch's query so the first four columns, which every branch has in the same
        ' order, are read by one shared block.
        cmd = New OleDbCommand(CmdTxt, con)
        cmd.Parameters.AddWithValue("?", If(srcint_ip, ""))
        read = cmd.ExecuteReader()

        ' With no row, int_name stays "", so neither the Serial nor the IsdnBri test matches and
        ' the link is reported as passable.
        If read.HasRows Then
            read.Read()
            int_name = read(1)
            dev_name = read(0)
            frame = read(3)
            isdn = read(2)

        End If
        read.Close()

        ' Serial interfaces compare their own encap_short and lmi_type from int_det with those of
        ' the destination interface.
        If InStr(int_name, "Serial") <> 0 Then
            cmd = New OleDbCommand("SELECT int_det.encap_short,int_det.lmi_type " & _
                                   "FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref " & _
                                   "where int_device.dev_name = ? and int_det.int_name = ? ", con)
            cmd.Parameters.AddWithValue("?", If(dev_name, ""))
            cmd.Parameters.AddWithValue("?", If(int_name, ""))
            read = cmd.ExecuteReader()
            If read.HasRows Then
                read.Read()
                lmi_typ = read(1)
                peer_lmitype = finddestlmityp()
                encap_type = finddestencaptype()
                ' If both ends use framerelay, the link passes only when the l2_frame flag is set
                ' and both LMI types are equal. If only one end uses framerelay, it fails. If
                ' neither does, discontinue keeps its starting True.
                If read(0) = "framerelay" And encap_type = "framerelay" Then
                    discontinue = False
                    If (frame = True) And (lmi_typ = peer_lmitype) Then

                        discontinue = True

                    End If

                ElseIf read(0) = "framerelay" And encap_type <> "framerelay" Then
                    discontinue = False

                ElseIf read(0) <> "framerelay" And encap_type = "framerelay" Then
                    discontinue = False
                End If

            End If
            read.Close()

        ElseIf InStr(int_name, "IsdnBri") <> 0 Then
            discontinue = False
            If isdn = True Then
                discontinue = True
            End If
        End If
        ' Concatenating a Boolean yields "True" or "False", so callers split on "#" to recover
        ' both parts.
        checking = discontinue & "#" & retasnum
        Return checking


    End Function

    ''' <summary>
    ''' Finds the destination interface and its device from the module-level des_ip in
    ''' riptbl/rdevtble, then returns that interface's lmi_type from int_det. It returns Nothing
    ''' when either lookup finds no row. VB string comparison treats Nothing as "".
    ''' </summary>
    Private Function finddestlmityp() As String
        Dim ltyp As String
        Dim cmd As OleDbCommand
        Dim dev_name As String = ""
        Dim reads As OleDbDataReader
        Dim int_name As String = ""
        cmd = New OleDbCommand("SELECT int_name,dev_no,dev_name FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?", con)
        cmd.Parameters.AddWithValue("?", If(des_ip, ""))
        reads = cmd.ExecuteReader()
        If reads.HasRows Then
            reads.Read()
            int_name = reads(0)
            dev_name = reads(2)
        End If
        reads.Close()
        cmd = New OleDbCommand("SELECT int_det.encap_short,int_det.lmi_type " & _
                                   "FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref " & _
                                   "where int_device.dev_name = ? and int_det.int_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(dev_name, ""))
        cmd.Parameters.AddWithValue("?", If(int_name, ""))
        reads = cmd.ExecuteReader()
        If reads.HasRows Then
            reads.Read()
            ltyp = reads(1)
        End If
        reads.Close()

        Return ltyp
    End Function

    ''' <summary>
    ''' Uses the same two lookups as finddestlmityp but returns column 0, encap_short, instead of
    ''' lmi_type.
    ''' </summary>
    Private Function finddestencaptype() As String
        Dim ltyp As String
        Dim cmd As OleDbCommand
        Dim dev_name As String = ""
        Dim reads As OleDbDataReader
        Dim int_name As String = ""
        cmd = New OleDbCommand("SELECT int_name,dev_no,dev_name FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?", con)
        cmd.Parameters.AddWithValue("?", If(des_ip, ""))
        reads = cmd.ExecuteReader()
        If reads.HasRows Then
            reads.Read()
            int_name = reads(0)
            dev_name = reads(2)
        End If
        reads.Close()
        cmd = New OleDbCommand("SELECT int_det.encap_short,int_det.lmi_type " & _
                                   "FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref " & _
                                   "where int_device.dev_name = ? and int_det.int_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(dev_name, ""))
        cmd.Parameters.AddWithValue("?", If(int_name, ""))
        reads = cmd.ExecuteReader()
        If reads.HasRows Then
            reads.Read()
            ltyp = reads(0)
        End If
        reads.Close()

        Return ltyp
    End Function


    ''' <summary>
    ''' Takes the device number from the first column of the device's rdevtble row and returns
    ''' column 1 of its eigrp_asnum row. An unknown device leaves dev_no at 0, and that 0 is then
    ''' used in the second query.
    ''' </summary>
    Private Function fetchasnum(ByVal devname As String) As Integer
        Dim cmd As OleDbCommand
        Dim dev_no As Integer
        Dim read As OleDbDataReader
        Dim eigrp_num As Integer
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(devname, ""))
        read = cmd.ExecuteReader
        If read.HasRows Then
            read.Read()
            dev_no = read(0)
        End If
        read.Close()
        cmd = New OleDbCommand("select * from eigrp_asnum where dev_no=" & dev_no, con)
        read = cmd.ExecuteReader
        If read.HasRows Then
            read.Read()
            eigrp_num = read(1)
        End If
        read.Close()
        Return eigrp_num
    End Function


    ''' <summary>
    ''' Sets src_prot and rout_tabl for the source interface. Priority runs riptbl, then osiptbl,
    ''' then default gateway ("dr"), then static route ("sr"), then eiiptbl. Rows whose nw_protocol
    ''' is "d" are skipped as if absent. Every step after the first runs only while src_prot is "",
    ''' so a caller reusing the module-level value must clear it first.
    ''' </summary>
    Private Sub checkfor_srcprotocol(ByVal srcint_ip As String)
        Dim cmd As OleDbCommand
        Dim conn_to_backbone As Boolean
        Dim read As OleDbDataReader
        Dim areanum As Integer
        Dim areatype As String
        cmd = New OleDbCommand("SELECT nw_protocol from " & riptbl & " where ip = ?  ", con)
        cmd.Parameters.AddWithValue("?", If(srcint_ip, ""))
        read = cmd.ExecuteReader()
        If read.HasRows Then
            read.Read()
            If read(0) <> "d" Then
                src_prot = read(0)
                rout_tabl = riptbl
            End If
        End If
        read.Close()
        If src_prot = "" Then

            cmd = New OleDbCommand("SELECT nw_protocol,int_area_num,int_area_type,con_to_backbone from " & osiptbl & " where ip = ?  ", con)
            cmd.Parameters.AddWithValue("?", If(srcint_ip, ""))
            read = cmd.ExecuteReader()
            If read.HasRows Then
                read.Read()
                If read(0) <> "d" Then
                    src_prot = read(0)
                    rout_tabl = osiptbl
                    areanum = read(1)
                    areatype = read(2)
                    conn_to_backbone = read(3)

                End If
            End If
            read.Close()

        End If

        If src_prot = "" Then
            ' The "dr" and "sr" results leave rout_tabl as it was, because neither helper touches
            ' it.
            src_prot = checkfor_defroute(deviceused)
        End If
        If src_prot = "" Then
            src_prot = checkfor_staroute(deviceused)
        End If
        If src_prot = "" Then
            cmd = New OleDbCommand("SELECT nw_protocol from " & eiiptbl & " where ip = ?  ", con)
            cmd.Parameters.AddWithValue("?", If(srcint_ip, ""))
            read = cmd.ExecuteReader()
            If read.HasRows Then
                read.Read()
                If read(0) <> "d" Then
                    src_prot = read(0)
                    rout_tabl = eiiptbl
                End If
            End If
            read.Close()
        End If
    End Sub

    Function checkfor_defroute(ByVal dev_use As String) As String
        Dim def_route_ad As String = ""
        Dim ret_def_route As String

        Dim retsetable As New DataTable()
        Dim rvbleadp As OleDbDataAdapter
        rvbleadp = New OleDbDataAdapter(" SELECT * from " & rvblestble & " where Config_Variable = 'default_gateway' ", con)
        rvbleadp.Fill(retsetable)
        For Each read As DataRow In retsetable.Rows
            For Each coly As DataColumn In retsetable.Columns
                If (coly.ColumnName = dev_use) Then
                    def_route_ad = IIf(IsDBNull(read(coly)), "UA", read(coly))
                    Exit For
                End If
            Next
            Exit For
        Next
        retsetable.Rows.Clear()
        If def_route_ad <> "UA" And def_route_ad <> "NA" And def_route_ad <> "" And def_route_ad <> "Unassigned" And def_route_ad <> "unassigned" Then
            ret_def_route = "dr"
        Else
            ret_def_route = ""
        End If
        checkfor_defroute = ret_def_route

    End Function


    ''' <summary>
    ''' Returns "sr" when staticroutedet has any row for the device's dev_no, otherwise "". An
    ''' unknown device name is looked up as dev_no 0.
    ''' </summary>
    Function checkfor_staroute(ByVal dev_use As String) As String
        Dim read As OleDbDataReader
        Dim cmd As OleDbCommand, ret_Stroute As String
        Dim dev_no As Integer
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(dev_use, ""))
        read = cmd.ExecuteReader()
        If read.HasRows Then
            read.Read()
            dev_no = read(0)

        End If
        read.Close()
        cmd = New OleDbCommand("SELECT * from staticroutedet where refdev =" & dev_no, con)
        read = cmd.ExecuteReader()
        If read.HasRows Then
            ret_Stroute = "sr"
        Else
            ret_Stroute = ""
        End If
        read.Close()
        checkfor_staroute = ret_Stroute
    End Function

    ''' <summary>
    ''' Starts from True. Only the first Namd_Aclist row is read, and its entries are evaluated only
    ''' when acl_name equals in_acl_name; otherwise True is returned unchanged.
    ''' </summary>
    Private Function inoutboundcheckfornamedaclist(ByVal ipadd As String, ByVal ipadd1 As String, ByVal boundtype As String) As Boolean
        Dim cmd As OleDbCommand
        Dim read As OleDbDataReader
        Dim inout_namd_acl_nm, in_acl_nm As String
        Dim out_acl_nm As String
        Dim aclmatch As Boolean
        Dim readasync As OleDbDataReader
        Dim accesscteria As String
        inoutboundcheckfornamedaclist = True
        'new command to check 
        cmd = New OleDbCommand("SELECT acl_name,in_acl_name,out_acl_name  FROM Namd_Aclist", con)
        read = cmd.ExecuteReader()

        If read.HasRows Then
            read.Read()
            inout_namd_acl_nm = read(0)
            in_acl_nm = read(1)
            out_acl_nm = read(2)
            If (inout_namd_acl_nm = in_acl_nm) Then
                ' From here the default becomes False. That default holds when the detail table is
                ' empty, when no entry matches, or when a matching entry has neither deciding flag
                ' set.
                inoutboundcheckfornamedaclist = False
            End If
        End If
        read.Close()
        'if there is no same name in list then no need to proceed further
        If (inoutboundcheckfornamedaclist = False) Then
            cmd = New OleDbCommand("SELECT * FROM Namd_Aclist_Det", con)
            readasync = cmd.ExecuteReader()
            If readasync.HasRows Then
                While readasync.Read
                    ' The first detail row whose address and wildcard columns match source_ip and
                    ' ipadd1 decides the outcome, and the loop stops there.
                    If ip_wildmask_check1(source_ip, ipadd1, readasync(3), readasync(7), readasync(4), readasync(8)) = True Then
                        accesscteria = readasync(2)
                        cmd = New OleDbCommand("select * from Protocol_match where trans_prot=?", con)
                        cmd.Parameters.AddWithValue("?", If(accesscteria, ""))
                        read = cmd.ExecuteReader()
                        ' A criterion of "ip" with no Protocol_match rows matches any protocol.
                        ' Otherwise a match needs a Protocol_match row for that criterion whose
                        ' third column equals scmds(0).
                        If read.HasRows = False And accesscteria = ("ip") Then

                            aclmatch = True
                        End If
                        Do While read.Read
                            If scmds(0) = read(2) Then

                                aclmatch = True
                                Exit Do
                            End If
                        Loop
                        read.Close()
                        If (readasync(0) = True) And aclmatch Then
                            inoutboundcheckfornamedaclist = True

                        ElseIf readasync(1) = True Then
                            inoutboundcheckfornamedaclist = False
                        End If
                        Exit While
                    End If
                End While
            Else
                inoutboundcheckfornamedaclist = False
            End If

            readasync.Close()
        End If
    End Function

End Module
