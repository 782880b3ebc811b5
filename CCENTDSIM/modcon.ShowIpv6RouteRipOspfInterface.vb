' Builds the text that simulated IPv6 show commands print: the routing table, an OSPFv3 summary,
' RIP and routing-protocol summaries, and per-interface IPv6 detail, all read from the OleDb
' database. Each display routine first turns the current device name in deviceused into a key,
' taken from the first column of the matching device-table row. It then queries IPV_Info and the
' protocol tables with that key as ref. The routines put their finished text in buffer1 instead of
' returning it, so callers read buffer1 after the call. They need con open and deviceused set
' first, and interface detail also needs interface_type. A stored "UA" marks an unassigned value.
Imports System.Data.OleDb
Imports System.Data
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Net.NetworkInformation
Imports VB = Microsoft.VisualBasic
Imports System.Object

Partial Module modcon

    ''' <summary>
    ''' Writes a "show ipv6 route" style listing into buffer1. Connected and local routes appear
    ''' only when the device's unicast routing value is exactly "enable". The two NULL0 entries for
    ''' FE80::/10 and FF00::/8 are appended in either case.
    ''' </summary>
    Private Function disp_ipv6route_info() As Object
        Dim cmd7 As OleDbCommand
        Dim command As OleDbCommand, device_id As Integer
        Dim txt As String
        Dim reader As OleDbDataReader
        Dim int_area_num As Integer, k As Integer
        Dim temp10 As String
        Dim inpstr() As String
        Dim int_wan_dhcp_mod As String
        Dim int_addname As String, ipv6_addr As String, ipv6_entaddr As String, sub_mask As String, listint_id As String

        command = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        command.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        reader = command.ExecuteReader()

        ' If no device row matches, device_id stays 0, so the later queries run with ref=0 and
        ' usually find nothing.
        If reader.HasRows Then
            reader.Read()
            device_id = CInt(reader.Item(0))
        End If
        reader.Close()

        'retrieve the value whether ip routing is enabled or disabled
        int_wan_dhcp_mod = fndipv6routingmode(deviceused)
        txt = "Codes: C - Connected, L - Local, S - Static, R - RIP, B - BGP" & vbNewLine & Space(7)
        txt = txt & "U - Per-user Static route" & vbNewLine & Space(7)
        txt = txt & "I1 - ISIS L1, I2 - ISIS L2, IA - ISIS interarea" & vbNewLine & Space(7)
        txt = txt & "O - OSPF intra, OI - OSPF inter, OE1 - OSPF ext 1, OE2 - OSPF ext 2"
        txt = txt & vbNewLine
        If (int_wan_dhcp_mod = "enable") Then
            ' Rows whose ip_fulladd is 'UA' are filtered out, so only interfaces with an assigned
            ' global address produce C and L routes.
            cmd7 = New OleDbCommand("select int_name,ip_fulladd,ip_entadd,subnet_mask,interface_id from IPV_Info where ref=" & device_id & " and " & " ip_fulladd<>'UA'", con)
            reader = cmd7.ExecuteReader()

            While reader.Read()
                int_addname = CStr(reader.Item(0))
                int_addname = modsave.functocheck_waninterfaces(int_addname)
                ipv6_addr = CStr(reader.Item(1))
                ipv6_entaddr = CStr(reader.Item(2))
                sub_mask = CStr(reader.Item(3))
                listint_id = CStr(reader.Item(4))

                ' When interface_id is set, the stored ip_entadd is used directly as the network
                ' prefix. Otherwise the prefix is cut out of the full address below.
                If (Not listint_id = "UA") Then
                    txt = txt & vbNewLine & "C    " & ipv6_entaddr & "::/" & sub_mask & " [0/0]" & vbNewLine & Space(6) & "via ::, " & int_addname
                    txt = txt & vbNewLine & "L    " & ipv6_addr & "/128 [0/0]" & vbNewLine & Space(6) & "via ::, " & int_addname
                Else
                    temp10 = ""
                    ' Keeps one colon-separated group for each 16 mask bits. With mask 64 and
                    ' 2001:DB8:1:1:0:0:0:1, four groups give "2001:DB8:1:1", shown as
                    ' 2001:DB8:1:1::/64. CInt rounds a fractional quotient to the nearest even
                    ' number, so 56/16 = 3.5 becomes 4. The stored address must spell out at least
                    ' that many groups.
                    int_area_num = CInt(sub_mask / 16)
                    inpstr = Split(ipv6_addr, ":")
                    For k = 0 To int_area_num - 1
                        temp10 = temp10 & inpstr(k) & ":"
                    Next k
                    ' Drops the trailing colon that the loop adds after the last kept group.
                    temp10 = Left(temp10, Len(temp10) - 1)
                    txt = txt & vbNewLine & "C    " & temp10 & "::/" & sub_mask & " [0/0]" & vbNewLine & Space(6) & "via ::, " & int_addname
                    txt = txt & vbNewLine & "L    " & ipv6_addr & "/128 [0/0]" & vbNewLine & Space(6) & "via ::, " & int_addname

                End If
            End While 'reader.Read()
            reader.Close()
        End If
        ' wan fe80
        txt = txt & vbNewLine & "L    FE80::/10 [0/0]" & vbNewLine & "      via ::, NULL0" & vbNewLine & "L    FF00::/8 [0/0]" & vbNewLine & "      via ::, NULL0" & vbNewLine
        ' The listing goes to buffer1; callers read it from there, not from a return value.
        buffer1 = txt
    End Function

    ''' <summary>
    ''' Returns the unicast routing setting for the current device. The variables table stores
    ''' settings as rows and devices as columns. The function takes the first 'unicast_routing' row
    ''' and returns the value in the column whose name matches deviceused, ignoring case. It reads
    ''' deviceused, not the dev_name argument. With no such row or column it returns "".
    ''' </summary>
    Private Function fndipv6routingmode(ByVal dev_name As String) As String
        Dim dt1 = New DataTable()
        Dim va_kk As String, input As String
        Dim adapter As OleDbDataAdapter = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'unicast_routing' ", con)
        input = ""
        adapter.Fill(dt1)

        For Each row As DataRow In dt1.Rows
            For Each col As DataColumn In dt1.Columns
                If (StrComp(col.ColumnName, deviceused, vbTextCompare)) = 0 Then
                    input = row(col)
                    Exit For
                End If
            Next
            ' Leaves after the first row, so when several rows match, only the first one counts.
            Exit For
        Next
        va_kk = input
        fndipv6routingmode = va_kk
    End Function

    ''' <summary>
    ''' Writes an OSPFv3 summary into buffer1: a process line from IPV6_OSPF_Info, then one "Area
    ''' is" line per row. The sh_qu argument is not read.
    ''' </summary>
    Private Sub disp_ipv6ospfinfo(ByVal sh_qu As String)
        Dim cmd As OleDbCommand
        Dim ospf_input As String, command As OleDbCommand, device_id As Integer
        Dim reader As OleDbDataReader
        Dim no_int_areas As Integer, int_area_num As Integer

        ospf_input = ""
        command = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        command.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        reader = command.ExecuteReader()

        If reader.HasRows Then
            reader.Read()
            device_id = CInt(reader.Item(0))
        End If
        reader.Close()

        cmd = New OleDbCommand("select proc_id,router_id from IPV6_OSPF_Info where ref=" & device_id, con)
        reader = cmd.ExecuteReader()

        ' Each row replaces the text, so the last row's proc_id and router_id are the ones shown.
        While reader.Read()
            ospf_input = "Routing Process " & Chr(34) & "ospfv3 " & reader.Item(0) & Chr(34) & " with ID " & reader.Item(1) & vbNewLine
            ospf_input = ospf_input & " It is an autonomous system boundary router" & vbNewLine & "   -- output omitted for brevity --"
        End While
        reader.Close()
        ' find the no of areas for router ospf

        cmd = New OleDbCommand("select count(int_area_num) from IPV6_OSPF_Info where ref=" & device_id, con)
        ' count(int_area_num) counts only rows with a non-null area. When it is zero, the area
        ' section is skipped and buffer1 holds just the process text, or "" if the device has no
        ' OSPF rows.
        reader = cmd.ExecuteReader()


        reader.Read()
        If reader(0) <> 0 Then
            no_int_areas = CInt(reader.Item(0))

            ' The "1 normal 0 stub 0 nssa" wording stays the same whatever the count is.
            ospf_input = ospf_input & vbNewLine & "Number of areas in this router is " & no_int_areas & ". 1 normal 0 stub 0 nssa"
            cmd = New OleDbCommand("select int_area_num from IPV6_OSPF_Info where ref=" & device_id, con)
            reader = cmd.ExecuteReader()

            ' Adds one line per row in reader order, so a repeated area number is printed again.
            While reader.Read()
                int_area_num = CInt(reader.Item(0))
                ospf_input = ospf_input & vbNewLine & "   Area is " & int_area_num & vbNewLine
            End While 'reader.Read()
            ospf_input = ospf_input & vbNewLine & " -- output omitted for brevity --" & vbNewLine
            reader.Close()
        End If
        buffer1 = ospf_input
    End Sub

    ''' <summary>
    ''' Picks the RIP summary or the protocol summary by exact match on sh_qu. For any other text,
    ''' buffer1 ends up as a lone newline.
    ''' </summary>
    Public Sub disp_ripinfo(ByVal sh_qu As String)
        Dim ospf_input As String, command As OleDbCommand, device_id As Integer
        Dim int_addname As String, protocol_int As String
        Dim reader As OleDbDataReader

        ospf_input = ""
        int_addname = ""
        command = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        command.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        reader = command.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            device_id = CInt(reader.Item(0))
        End If
        reader.Close()

        If (sh_qu = "show Router ipv6 rip") Then
            ' Router-level settings come first. If IPV6_riprouter_info has a row for the device,
            ' its first row fills the text by column position: 5 process name, 0 maximum paths, 1
            ' update, 2 expire, 3 holddown, 4 garbage collect. Reordering that table's columns
            ' changes the output.
            command = New OleDbCommand("select * from IPV6_riprouter_info where ref=" & device_id, con)
            reader = command.ExecuteReader()
            If (reader.HasRows) Then
                reader.Read()
                ospf_input = "RIP process " & reader.Item(5) & ", port 521, multicast-group FF02::9, pid 62" & vbNewLine & _
                "    Administrative distance is 120. Maximum paths is " & reader.Item(0) & vbNewLine & _
                "    Updates every " & reader.Item(1) & " seconds, expire after " & reader.Item(2) & vbNewLine & _
                "    Holddown lasts " & reader.Item(3) & " seconds, garbage collect after " & reader.Item(4) & vbNewLine & _
                "    Split horizon is on; poison reverse is off" & vbNewLine & _
                "    Default routes are generated" & vbNewLine & _
                "    Periodic updates 223, trigger updates 1" & vbNewLine & _
                "   Interfaces:"
                reader.Close()
            Else
                ' Fallback when there are no router settings. Each IPV6_rip_info row replaces the
                ' text, so only the last row's process name (column 1) and interface (column 0)
                ' appear, and every timer shows as UA.
                command = New OleDbCommand("select * from IPV6_rip_info where ref=" & device_id, con)
                reader = command.ExecuteReader()
                While reader.Read()
                    int_addname = CStr(reader.Item(0))
                    int_addname = modsave.functocheck_waninterfaces(int_addname)
                    ospf_input = "RIP process " & reader.Item(1) & ", port 521, multicast-group FF02::9, pid 62" & vbNewLine & _
                    "    Administrative distance is 120. Maximum paths is UA" & vbNewLine & _
                    "    Updates every UA" & ", expire after UA" & vbNewLine & _
                    "    Holddown lasts  UA, garbage collect after UA" & vbNewLine & _
                    "    Split horizon is on; poison reverse is off" & vbNewLine & _
                    "    Default routes are generated" & vbNewLine & _
                    "    Periodic updates 223, trigger updates 1" & vbNewLine & _
                    "   Interfaces:" & vbNewLine & Space(5) & int_addname
                End While
                reader.Close()
            End If

        ElseIf (sh_qu = "show Router ipv6 protocols") Then

            ' The first row whose nw_protocol is "r", "e" or "o" picks the third protocol line
            ' (RIP, EIGRP or OSPF), and the loop stops there. Rows with any other code are passed
            ' over. If none match, there is no header and the interface list starts with an empty
            ' line.
            command = New OleDbCommand("select nw_protocol from IPV_Info where ref = " & device_id, con)
            reader = command.ExecuteReader()
            While reader.Read()
                protocol_int = CStr(reader.Item(0))
                If protocol_int = "r" Then
                    ospf_input = "IPv6 Routing Protocol is " & Chr(34) & "connected" & Chr(34) & vbNewLine & "IPv6 Routing Protocol is " & Chr(34) & "static" & Chr(34) & vbNewLine & "IPv6 Routing Protocol is " & Chr(34) & "RIP" & Chr(34)
                    ospf_input = ospf_input & vbNewLine & "  Interfaces:"
                    Exit While
                ElseIf (protocol_int = "e") Then
                    ospf_input = "IPv6 Routing Protocol is " & Chr(34) & "connected" & Chr(34) & vbNewLine & "IPv6 Routing Protocol is " & Chr(34) & "static" & Chr(34) & vbNewLine & "IPv6 Routing Protocol is " & Chr(34) & "EIGRP" & Chr(34)
                    ospf_input = ospf_input & vbNewLine & "  Interfaces:"
                    Exit While
                ElseIf (protocol_int = "o") Then
                    ospf_input = "IPv6 Routing Protocol is " & Chr(34) & "connected" & Chr(34) & vbNewLine & "IPv6 Routing Protocol is " & Chr(34) & "static" & Chr(34) & vbNewLine & "IPv6 Routing Protocol is " & Chr(34) & "OSPF" & Chr(34)
                    ospf_input = ospf_input & vbNewLine & "  Interfaces:"
                    Exit While
                End If
            End While

            reader.Close()
            ' A second pass over the same table lists every interface whose nw_protocol is not
            ' "d", in reader order, under whichever header was chosen.
            command = New OleDbCommand("select int_name,nw_protocol from IPV_Info where ref=" & device_id, con)
            reader = command.ExecuteReader()
            While reader.Read()
                If (reader.Item(1) <> "d") Then
                    int_addname = CStr(reader.Item(0))
                    int_addname = modsave.functocheck_waninterfaces(int_addname)
                    ospf_input = ospf_input & vbNewLine & Space(5) & int_addname
                End If
            End While
            ' The trailer is added whenever a header or at least one interface was written.
            If (ospf_input <> "") Then
                ospf_input = ospf_input & vbNewLine & "-- output omitted for brevity --"
            End If
        End If
        buffer1 = ospf_input & vbNewLine
    End Sub

    ''' <summary>
    ''' Writes "show ipv6 interface" style detail for interface_type on the current device into
    ''' buffer1. If no IPV_Info row matches, buffer1 is just a newline.
    ''' </summary>
    Private Sub disp_routeripv6det()
        Dim command As OleDbCommand, device_id As Integer
        Dim reader As OleDbDataReader
        Dim ipv6_det() As String
        Dim ipv6_op As String, int_addname As String
        Dim ipv6_desc As String, ipv6_det_adm As String, ipv6_enab As String, ipv6_linadd As String
        Dim linkaddu As String, m As Integer, n As Integer
        Dim ac11() As String, ipv6_addr As String, ipv6_entaddr As String

        ipv6_op = ""
        ipv6_enab = ""
        ipv6_linadd = ""
        int_addname = ""
        ' These MTU, ICMP and ND lines are fixed text, printed the same for every interface.
        ipv6_det_adm = "MTU is 1500 bytes" & vbNewLine & "ICMP error messages limited to every 500 milliseconds" & vbNewLine & "ND advertised reachable time is 0 milliseconds" & vbNewLine & "ND advertised retransmit interval is 0 milliseconds" & vbNewLine & "ND router advertisements are sent every 200 seconds" & vbNewLine & "ND router advertisements live for 1800 seconds" & vbNewLine & "Hosts use stateles autoconfig for addresses."
        command = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        command.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        reader = command.ExecuteReader()

        If reader.HasRows Then
            reader.Read()
            device_id = CInt(reader.Item(0))
        End If
        reader.Close()

        ' The interface name is bound as a parameter, while the integer device key is concatenated
        ' into the SQL text.
        command = New OleDbCommand("select ip_fulladd,subnet_mask,interface_id,link_localaddr,ipv6_enable from IPV_Info where int_name=? and ref=" & device_id, con)
        command.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        reader = command.ExecuteReader()

        If reader.HasRows Then
            reader.Read()
            ipv6_addr = CStr(reader.Item(0))
            linkaddu = CStr(reader.Item(3))
            int_addname = interface_type
            int_addname = modsave.functocheck_waninterfaces(int_addname)
            ' IPv6 counts as enabled when either the global address or the link-local address is
            ' assigned. Only when both are "UA" does the interface show as disabled and down.
            If ipv6_addr <> "UA" Or linkaddu <> "UA" Then

                ipv6_desc = "ipv6 is enabled"
                ipv6_addr = reader.Item(0)
                If (ipv6_addr <> "UA") Then
                    ' Same prefix rule as the route listing. For 2001:DB8:ACAD:1:0:0:0:1 with mask
                    ' 64, m is 4 and ipv6_op becomes "2001:DB8:ACAD:1". Assigning the Double
                    ' quotient to an Integer rounds to the nearest even number.
                    m = reader.Item(1) / 16
                    ac11 = Split(ipv6_addr, ":")
                    For n = 0 To m - 1
                        ipv6_op = ipv6_op & ac11(n) & ":"
                    Next n
                    ipv6_op = Left(ipv6_op, Len(ipv6_op) - 1)
                Else
                    ' With no global address but a link-local one, the subnet line reads like
                    ' "UA/64".
                    ipv6_op = "UA"

                End If
                ' A set interface_id marks the address as EUI-64, for example "2001:DB8:ACAD:1/64
                ' EUI-64". Note that no "::" is added here.
                If (reader.Item(2) <> "UA") Then
                    ipv6_op = ipv6_op & "/" & reader.Item(1) & " EUI-64"

                Else
                    ipv6_op = ipv6_op & "/" & reader.Item(1)
                End If

                ipv6_entaddr = CStr(reader.Item(3))
                ' This keeps group 0 and groups 4 to 7, so link_localaddr needs eight
                ' colon-separated groups. For example, FE80:0:0:0:20C:29FF:FE12:3456 becomes
                ' FE80::20C:29FF:FE12:3456. An unassigned link_localaddr is shown as "UA".
                If ipv6_entaddr <> "UA" Then
                    ipv6_det = Split(ipv6_entaddr, ":")
                    ipv6_entaddr = ipv6_det(0) & "::" & ipv6_det(4) & ":" & ipv6_det(5) & ":" & ipv6_det(6) & ":" & ipv6_det(7)
                End If

                ipv6_enab = "up"
                ' The global unicast line prints the stored ip_fulladd as it is, and the interface
                ' is always reported as up/up in this branch.
                ipv6_linadd = int_addname & " is " & ipv6_enab & "," & " line protocol is " & ipv6_enab & vbNewLine & ipv6_desc & "," & " link local address is " & ipv6_entaddr & vbNewLine & "Global unicast address(es): " & reader.Item(0) & "," & vbNewLine & "Subnet is " & ipv6_op & vbNewLine & ipv6_det_adm & vbNewLine & "! Lines omitted for brevity"
            Else

                ipv6_desc = "ipv6 is disabled"
                ipv6_enab = "down"
                ' In the disabled branch the subnet shows only the mask length, and the link-local
                ' address is printed as stored, uncompressed.
                ipv6_op = reader.Item(1)
                ipv6_linadd = int_addname & " is " & ipv6_enab & "," & _
                                         " line protocol is " & ipv6_enab & vbNewLine & ipv6_desc & "," & _
                                         " link local address is " & reader.Item(3) & vbNewLine & "Global unicast address(es): " & reader.Item(0) & "," & vbNewLine & "Subnet is " & ipv6_op & vbNewLine & ipv6_det_adm & vbNewLine & "! Lines omitted for brevity"
            End If
        End If
        reader.Close()
        ' Hands the detail text to callers through buffer1.
        buffer1 = ipv6_linadd & vbNewLine
    End Sub

End Module
