' Builds router-style console text for the device named in deviceused: classful routing-table
' groups, the EIGRP topology and neighbour listings, the default gateway and the "show ip
' protocols" sections. Data comes over the shared OLE DB connection con, from a device table
' joined to per-protocol interface tables on dev_no = ref. The condfor_class functions format one
' classful network from parallel arrays and mark each printed entry in used_subnet, so a caller
' walking several networks prints no entry twice. The display subs leave their text in buffer1
' instead of returning it. Interface names pass through functocheck_waninterfaces before they are
' shown.
Imports System.Data.OleDb

Partial Module modcon
    ''' <summary>
    ''' Formats the routes whose first three octets equal first_octate. subnet, used_subnet,
    ''' out_interface and via_ip are parallel arrays indexed alike, and the loop stops one short of
    ''' UBound(subnet), so the last slot is never printed. used_subnet elements are changed in
    ''' place; an array passed ByVal still shares its elements, so the caller sees the "Y" marks
    ''' afterwards. Each subnet needs at least three dot parts, or the Split indexing fails.
    ''' </summary>
    Private Function condfor_classCipadd(ByVal subnet() As String, ByVal used_subnet() As String, ByVal out_interface() As String, ByVal via_ip() As String, ByVal first_octate As String, ByVal strtmp As String) As String
        Dim fullsubnet, subnettobechkd As String, tt, ff As Integer
        Dim subnetsplit() As String, chk_val As Boolean
        Dim lessoctet As Integer = 0
        Dim buff As String = "", itfgname As String = ""
        For tt = 0 To (UBound(subnet) - 1)
            If used_subnet(tt) = "N" Then
                itfgname = out_interface(tt)
                itfgname = functocheck_waninterfaces(itfgname)
                subnetsplit = Split(subnet(tt), ".")
                fullsubnet = subnetsplit(0) & "." & subnetsplit(1) & "." & subnetsplit(2)
                If first_octate = fullsubnet Then
                    chk_val = False
                    For ff = 0 To UBound(subnet)
                        ' ff = tt = False reads as (ff = tt) = False, so it tests that ff differs
                        ' from tt. The loop looks for another index with the identical subnet
                        ' string that is already marked "Y". The first occurrence in array order
                        ' is printed in full, and later duplicates print only a continuation line.
                        If subnet(ff) = subnet(tt) And ff = tt = False And used_subnet(ff) = "Y" Then
                            chk_val = True
                            Exit For
                        End If
                    Next ff
                    If chk_val = False Then
                        lessoctet = lessoctet + 1
                        ' A via_ip of "NA" marks a directly connected entry, shown with the fixed
                        ' C code. Any other value is a next hop, shown after the caller's strtmp
                        ' prefix with fixed metric and timer text.
                        If via_ip(tt) = "NA" Then
                            buff = buff & vbCrLf & ("C    " & subnet(tt) & " is directly connected, " & itfgname)
                        Else
                            buff = buff & vbCrLf & strtmp & ("         " & subnet(tt) & "       [110/324] via " & via_ip(tt) & ", 00:00:08, " & itfgname)
                        End If
                    Else
                        If via_ip(tt) = "NA" Then
                            buff = buff & vbCrLf & "C      is directly connected, " & itfgname
                        Else
                            buff = buff & vbCrLf & strtmp & "                                   [110/324] via " & via_ip(tt) & ", 00:00:08, " & itfgname
                        End If
                    End If
                    ' The mark is set once the entry is printed. It keeps later duplicate checks
                    ' and later calls on the same arrays from treating the entry as unprinted.
                    used_subnet(tt) = "Y"
                End If
            End If
        Next tt
        ' The summary line is appended after the entries, so it comes last in the returned text.
        buff = buff & vbCrLf & ("     " & first_octate & ".0 is subnetted, " & lessoctet & " subnets")
        condfor_classCipadd = buff
    End Function
    ''' <summary>
    ''' Follows the same steps as condfor_classCipadd, but an entry matches when its first two
    ''' octets equal first_octate, and the summary names the network with ".0.0". Each subnet needs
    ''' at least two dot parts.
    ''' </summary>
    Private Function condfor_classBipadd(ByVal subnet() As String, ByVal used_subnet() As String, ByVal out_interface() As String, ByVal via_ip() As String, ByVal first_octate As String, ByVal strtmp As String) As String
        Dim fullsubnet, subnettobechkd As String, tt, ff As Integer, subnetsplit() As String, chk_val As Boolean
        Dim lessoctet As Integer = 0
        Dim buff As String = "", itfgname As String = ""
        lessoctet = 0
        For tt = 0 To (UBound(subnet) - 1)
            If used_subnet(tt) = "N" Then
                itfgname = out_interface(tt)
                itfgname = functocheck_waninterfaces(itfgname)
                subnetsplit = Split(subnet(tt), ".")
                fullsubnet = subnetsplit(0) & "." & subnetsplit(1)
                If first_octate = fullsubnet Then
                    chk_val = False
                    For ff = 0 To UBound(subnet)
                        If subnet(ff) = subnet(tt) And ff = tt = False And used_subnet(ff) = "Y" Then
                            chk_val = True
                            Exit For
                        End If
                    Next ff
                    If chk_val = False Then
                        lessoctet = lessoctet + 1
                        If via_ip(tt) = "NA" Then
                            buff = buff & vbCrLf & ("C    " & subnet(tt) & " is directly connected, " & itfgname)
                        Else
                            buff = buff & vbCrLf & strtmp & ("         " & subnet(tt) & "       [110/324] via " & via_ip(tt) & ", 00:00:08, " & itfgname)
                        End If
                    Else
                        If via_ip(tt) = "NA" Then
                            buff = buff & vbCrLf & "C      is directly connected, " & itfgname
                        Else
                            buff = buff & vbCrLf & strtmp & "                                   [110/324] via " & via_ip(tt) & ", 00:00:08, " & itfgname
                        End If
                    End If
                    used_subnet(tt) = "Y"
                End If
            End If
        Next tt
        buff = buff & vbCrLf & ("     " & first_octate & ".0.0 is subnetted, " & lessoctet & " subnets")
        condfor_classBipadd = buff
    End Function
    ''' <summary>
    ''' Follows the same steps for a one-octet network. Here first_octate is an Integer, and the
    ''' first dot part of each subnet is converted to Integer before the comparison. That part must
    ''' therefore be numeric, or the conversion throws, and "010" would match 10.
    ''' </summary>
    Private Function condfor_classAipadd(ByVal subnet() As String, ByVal used_subnet() As String, ByVal out_interface() As String, ByVal via_ip() As String, ByVal first_octate As Integer, ByVal strtmp As String) As String
        Dim fullsubnet As Integer, tt, ff As Integer, subnetsplit() As String, chk_val As Boolean
        Dim lessoctet As Integer = 0, buff As String = "", itfgname As String = ""
        For tt = 0 To (UBound(subnet) - 1)
            If used_subnet(tt) = "N" Then
                itfgname = out_interface(tt)
                itfgname = functocheck_waninterfaces(itfgname)
                subnetsplit = Split(subnet(tt), ".")
                fullsubnet = subnetsplit(0)
                If first_octate = fullsubnet Then
                    chk_val = False
                    For ff = 0 To UBound(subnet)
                        If subnet(ff) = subnet(tt) And ff = tt = False And used_subnet(ff) = "Y" Then
                            chk_val = True
                            Exit For
                        End If
                    Next ff
                    If chk_val = False Then
                        lessoctet = lessoctet + 1
                        If via_ip(tt) = "NA" Then
                            buff = buff & vbCrLf & ("C        " & subnet(tt) & " is directly connected, " & itfgname)
                        Else
                            buff = buff & vbCrLf & strtmp & ("         " & subnet(tt) & "       [110/324] via " & via_ip(tt) & ", 00:00:08, " & itfgname)
                        End If
                    Else
                        If via_ip(tt) = "NA" Then
                            buff = buff & vbCrLf & "C          is directly connected, " & itfgname
                        Else
                            buff = buff & vbCrLf & strtmp & "                                   [110/324] via " & via_ip(tt) & ", 00:00:08, " & itfgname
                        End If
                    End If
                    used_subnet(tt) = "Y"
                End If
            End If
        Next tt
        buff = buff & vbCrLf & ("     " & first_octate & ".0.0.0 is subnetted, " & lessoctet & " subnets")
        condfor_classAipadd = buff
    End Function
    ''' <summary>
    ''' Returns the default gateway stored for the current device. The settings table keeps one
    ''' column per device, so the value is found by matching a column name to deviceused in the row
    ''' whose Config_Variable is 'default_gateway'. With no such row or no matching column, the
    ''' result is an empty string.
    ''' </summary>
    Public Function finddefgateway() As String
        Dim carddtble As New DataTable
        Dim aptr As OleDbDataAdapter
        Dim qtemp, retval As String
        retval = ""

        qtemp = "SELECT * from " & rvblestble & " where Config_Variable = 'default_gateway' "

        aptr = New OleDbDataAdapter(qtemp, con)
        aptr.Fill(carddtble)

        For Each rw As DataRow In carddtble.Rows
            For Each cl As DataColumn In carddtble.Columns
                If cl.ColumnName = deviceused Then
                    retval = rw(cl)
                    Exit For
                End If
            Next
            ' The loop stops after the first row, whether or not a matching column was found.
            Exit For
        Next
        finddefgateway = retval
    End Function
    ''' <summary>
    ''' Builds the EIGRP topology listing for deviceused into buffer1. Each EIGRP interface row of
    ''' the device is reduced to its network address with subnetanding. Rows whose next hop address
    ''' is empty or "UA" are left out.
    ''' </summary>
    Private Sub disp_routereigrptopology()
        Dim cmdd As OleDbCommand
        Dim rdr1, rdr2 As OleDbDataReader
        Dim netadd, submask As String
        Dim buff As String = ""
        Dim buffer As String = "IP-EIGRP Topology Process 77" & vbCrLf & vbCrLf & "Codes: P - Passive, A - Active, U - Update, Q - Query," & vbCrLf & "r - Reply status" & vbCrLf
        Dim succes_count As Integer, fullsubnet, statusupdate, nexthopintname, nhopip As String
        cmdd = New OleDbCommand("SELECT [" & eiiptbl & "].[int_name],[" & eiiptbl & "].[ip],[" & eiiptbl & "].[mask],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[next_hopip] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[nw_protocol] = 'e' ", con)
        cmdd.Parameters.AddWithValue("?", deviceused)
        rdr1 = cmdd.ExecuteReader()
        Do While rdr1.Read = True
            ' Despite the names, statusupdate takes the next_hopip column and nhopip takes the
            ' next_hop_intname column. The output line prints the address after "via" and the
            ' converted interface name after it.
            netadd = rdr1(1)
            submask = rdr1(2)
            statusupdate = rdr1(5)
            nhopip = rdr1(4)
            nhopip = functocheck_waninterfaces(nhopip)
            fullsubnet = subnetanding(netadd, submask)
            If statusupdate <> "UA" And statusupdate <> "" Then
                cmdd = New OleDbCommand("select count(next_hop_devname) from " & eiiptbl & " inner join " & eidevtble & " ON [" & eiiptbl & "].[ref]= [" & eidevtble & "].[dev_no] where [" & eidevtble & "].[dev_name]=? and [" & eiiptbl & "].[nw_protocol]='e' and [" & eiiptbl & "].[ip]=?", con)
                cmdd.Parameters.AddWithValue("?", deviceused)
                cmdd.Parameters.AddWithValue("?", netadd)
                rdr2 = cmdd.ExecuteReader()
                rdr2.Read()
                succes_count = rdr2(0)
                rdr2.Close()
                ' buff is never filled, so an empty slot stands between the network and the comma.
                buffer = buffer & vbCrLf & "P " & fullsubnet & " " & buff & ", " & succes_count & " successors, FD is - " & vbCrLf & "via " & statusupdate & ", " & nhopip & vbCrLf
            End If
        Loop
        rdr1.Close()
        ' The result goes to the shared buffer1, where the caller reads it, instead of being
        ' returned.
        buffer1 = buffer
    End Sub
    ''' <summary>
    ''' Lists the EIGRP neighbours of deviceused into buffer1. For each active EIGRP interface of
    ''' the device, it follows next_hop_devname and next_hop_intname to the matching active EIGRP
    ''' interface on that device and prints that interface's address. The timing columns are filled
    ''' with dashes.
    ''' </summary>
    Private Sub disp_routereigrpnegdet()
        Dim cmdd As OleDbCommand
        Dim rdr1, rdr2 As OleDbDataReader
        Dim bufferst As String = "Address           Interface         Holdtime  Uptime    Q      Seq   SRTT   RTO   " & vbCrLf & Space(36) & "(secs)    (h:m:s)   count  Num   (ms)   (ms)   "
        Dim nexthopdevname, nexthopintname, nexthoplipint As String
        cmdd = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[nw_protocol] = 'e' and [" & eiiptbl & "].[int_status] = yes ", con)
        cmdd.Parameters.AddWithValue("?", deviceused)
        rdr1 = cmdd.ExecuteReader()
        Do While rdr1.Read()
            nexthopdevname = rdr1(0)
            nexthopintname = rdr1(1)
            nexthoplipint = nexthopintname
            nexthoplipint = functocheck_waninterfaces(nexthoplipint)
            ' Only the first matching neighbour row is used. When none matches, nothing is printed
            ' for this entry.
            cmdd = New OleDbCommand("SELECT [" & eiiptbl & "].[ip],[" & eiiptbl & "].[next_hop_intname] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[int_name] = ? and [" & eiiptbl & "].[nw_protocol] = 'e' and [" & eiiptbl & "].[int_status] = yes ", con)
            cmdd.Parameters.AddWithValue("?", nexthopdevname)
            cmdd.Parameters.AddWithValue("?", nexthopintname)
            rdr2 = cmdd.ExecuteReader()
            If rdr2.HasRows Then
                rdr2.Read()
                If rdr2(0) <> "UA" And rdr2(0) <> "" Then
                    ' Columns are padded to 18 characters with Space(18 - Len(...)), so an address
                    ' or name longer than 18 would pass Space a negative count, which it rejects.
                    ' The Interface column shows the converted next_hop_intname, the name of the
                    ' interface on the next-hop device.
                    bufferst = bufferst & vbCrLf & rdr2(0) & Space(18 - (Len(rdr2(0)))) & nexthoplipint & Space(18 - Len(nexthoplipint)) & " -        " & " -        " & " -     " & " -    " & " -     " & " -    "
                End If
            End If
            rdr2.Close()
        Loop
        rdr1.Close()
        buffer1 = bufferst & vbCrLf
    End Sub
    ''' <summary>
    ''' Joins the EIGRP, RIP and OSPF sections into buffer1, in that order, with a line break
    ''' between each. A section for a protocol the device does not run comes back empty, which
    ''' leaves only its line break.
    ''' </summary>
    Private Sub procto_showipprotocols()
        Dim buffer, buff1 As String
        Dim buff2, buff3, buff4 As String
        buffer = ""
        buff1 = ""
        buff2 = ""
        buff3 = ""
        buff4 = ""
        buff1 = functoret_ipeigrpprotdet()
        buff2 = functoret_ipripprotdet()
        buff3 = functoret_ipospfprotdet()
        buffer = buff1 & vbCrLf & buff2 & vbCrLf & buff3
        buffer1 = buffer
    End Sub
    ''' <summary>
    ''' Returns the OSPF part of the protocols listing, or an empty string when the device has no
    ''' OSPF interface row. The first query only tests whether such a row exists. The next two
    ''' queries list each OSPF interface name and then each interface's network address.
    ''' </summary>
    Private Function functoret_ipospfprotdet() As String
        Dim cmdd As OleDbCommand
        Dim rdr1, rdr2 As OleDbDataReader
        Dim networkaddress, netmask, networkaddressofeigrp, netmaskofeigrp, itfgname, itfgmask, joineingrpnwk, eigrp As String
        Dim buff As String = ""
        Dim getrip(3), getripmask(3) As String
        Dim getneigrpaf(), getnmeigrpaf() As String
        Dim buffer As String = "", buff1 As String = "", nwr, nwrv As String
        cmdd = New OleDbCommand("select nw_protocol from " & osiptbl & " inner join " & osdevtble & " ON [" & osdevtble & "].[dev_no]= [" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name]= ? and [" & osiptbl & "].[nw_protocol]='o'", con)
        cmdd.Parameters.AddWithValue("?", deviceused)
        rdr1 = cmdd.ExecuteReader()
        If rdr1.HasRows = True Then
            rdr1.Read()
            nwr = rdr1(0)
            ' The timer, filter and version text is fixed. Only the interface and network lines
            ' come from the data.
            buffer = "Routing Protocol is ospf" & vbCrLf & "Sending updates every 30 seconds, next due in 2 seconds" & vbCrLf & "Invalid after 180 seconds, hold down 180, flushed after 240" & vbCrLf & "Outgoing update filter list for all interfaces is not set " & vbCrLf & "Incoming update filter list for all interfaces is not set" & vbCrLf & "Redistributing:ospf" & vbCrLf & "Default version control: send version 2, receive version 2 " & vbCrLf & "Interface           Send  Recv  Key-chain  "
            cmdd = New OleDbCommand("SELECT [" & osiptbl & "].[int_name],[" & osiptbl & "].[ip] from " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o' ", con)
            cmdd.Parameters.AddWithValue("?", deviceused)
            rdr2 = cmdd.ExecuteReader()
            While rdr2.Read()
                networkaddress = rdr2(0)
                networkaddress = functocheck_waninterfaces(networkaddress)
                ' Interface names are left-aligned in 20 characters and given fixed send and
                ' receive values of 2. A name longer than 20 would pass Space a negative count.
                buff1 = buff1 & vbCrLf & (networkaddress & Space(20 - Len(networkaddress)) & " 2     2    " & "trees ")
            End While
            rdr2.Close()
            buffer = buffer & vbCrLf & (buff1) & vbCrLf & "Routing for Networks:" & vbCrLf
            cmdd = New OleDbCommand("SELECT [" & osiptbl & "].[ip],[" & osiptbl & "].[mask] from " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o' ", con)
            cmdd.Parameters.AddWithValue("?", deviceused)
            rdr2 = cmdd.ExecuteReader()
            While rdr2.Read()
                eigrp = rdr2(0)
                joineingrpnwk = rdr2(1)
                getneigrpaf = Split(eigrp, ".")
                getnmeigrpaf = Split(joineingrpnwk, ".")
                ' Only a four-part address is masked and listed. The mask must have at least as
                ' many parts as the address, or indexing fails.
                If UBound(getneigrpaf) = 3 Then
                    Dim x As Integer
                    For x = 0 To UBound(getneigrpaf)
                        getrip(x) = getneigrpaf(x) And getnmeigrpaf(x)
                    Next
                    nwrv = getrip(0) & "." & getrip(1) & "." & getrip(2) & "." & getrip(3)
                    buffer = buffer & nwrv & vbCrLf
                End If
            End While
            rdr2.Close()
        End If
        rdr1.Close()
        functoret_ipospfprotdet = buffer
    End Function
    ''' <summary>
    ''' Returns the RIP part of the listing, built from the RIP tables with the same steps as the
    ''' OSPF part. The result is an empty string when the device has no RIP row.
    ''' </summary>
    Private Function functoret_ipripprotdet() As String
        Dim cmdd As OleDbCommand
        Dim rdr1, rdr2 As OleDbDataReader
        Dim networkaddress, netmask, networkaddressofeigrp, netmaskofeigrp, itfgname, itfgmask, joineingrpnwk, eigrp As String
        Dim buff As String = ""
        Dim getrip(3), getripmask(3) As String
        Dim getneigrpaf(), getnmeigrpaf() As String
        Dim buffer As String = "", buff1 As String = "", nwr, nwrv As String
        cmdd = New OleDbCommand("select nw_protocol from " & riptbl & " inner join " & rdevtble & " ON [" & rdevtble & "].[dev_no]= [" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name]= ? and [" & riptbl & "].[nw_protocol]='r'", con)
        cmdd.Parameters.AddWithValue("?", deviceused)
        rdr1 = cmdd.ExecuteReader()
        If rdr1.HasRows = True Then
            rdr1.Read()
            nwr = rdr1(0)
            ' The protocol name follows the module's versno: 2 gives "rip v2" and 0 gives "rip".
            ' Any other value leaves the name blank in both the heading and the Redistributing
            ' line.
            If nwr = "r" And versno = 2 Then
                buff = "rip v2"
            ElseIf nwr = "r" And versno = 0 Then
                buff = "rip"
            End If
            buffer = "Routing Protocol is " & buff & vbCrLf & "Sending updates every 30 seconds, next due in 2 seconds" & vbCrLf & "Invalid after 180 seconds, hold down 180, flushed after 240" & vbCrLf & "Outgoing update filter list for all interfaces is not set " & vbCrLf & "Incoming update filter list for all interfaces is not set " & vbCrLf & "Redistributing:" & buff & vbCrLf & "Default version control: send version 2, receive version 2 " & vbCrLf & "Interface           Send  Recv  Key-chain  "
            cmdd = New OleDbCommand("SELECT [" & riptbl & "].[int_name],[" & riptbl & "].[ip] from " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[nw_protocol] = 'r' ", con)
            cmdd.Parameters.AddWithValue("?", deviceused)
            rdr2 = cmdd.ExecuteReader()
            While rdr2.Read()
                networkaddress = rdr2(0)
                networkaddress = functocheck_waninterfaces(networkaddress)
                buff1 = buff1 & vbCrLf & (networkaddress & Space(20 - Len(networkaddress)) & " 2     2    " & "trees ")
            End While
            rdr2.Close()
            buffer = buffer & vbCrLf & (buff1) & vbCrLf & "Routing for Networks:" & vbCrLf
            cmdd = New OleDbCommand("SELECT [" & riptbl & "].[ip],[" & riptbl & "].[mask] from " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[nw_protocol] = 'r' ", con)
            cmdd.Parameters.AddWithValue("?", deviceused)
            rdr2 = cmdd.ExecuteReader()
            While rdr2.Read()
                eigrp = rdr2(0)
                joineingrpnwk = rdr2(1)
                getneigrpaf = Split(eigrp, ".")
                getnmeigrpaf = Split(joineingrpnwk, ".")
                ' Same masking rule as the OSPF section: a non four-part address is not listed.
                If UBound(getneigrpaf) = 3 Then
                    Dim x As Integer
                    For x = 0 To UBound(getneigrpaf)
                        getrip(x) = getneigrpaf(x) And getnmeigrpaf(x)
                    Next
                    nwrv = getrip(0) & "." & getrip(1) & "." & getrip(2) & "." & getrip(3)
                    buffer = buffer & nwrv & vbCrLf
                End If
            End While
            rdr2.Close()
        End If
        rdr1.Close()
        functoret_ipripprotdet = buffer
    End Function
End Module
