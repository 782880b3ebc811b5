' Produces the text output of several simulated device "show" commands: an IPv6 interface brief,
' switch port-security details, a single VLAN's info, and a BGP route-map. Each routine looks up
' the current device (`deviceused`) through the shared OleDb connection `con`, reads its rows, and
' fills in fixed output templates. Each routine assigns its result to the module field `buffer1`,
' replacing the previous value, so `buffer1` holds only the latest command's output. A VLAN
' builder is chosen by the device's VTP mode. `functo_retipv6det` turns parsed command tokens into
' a canonical IPv6 show-query string.
Option Explicit On
Imports System.Data.OleDb

Partial Module modcon

#Region "IPv6"

    ' This private subroutine returns the ipv6 interfaces brief data.
    Private Sub disp_routeripv6interfacebrief()
        Dim cmd As OleDbCommand
        ' Stays 0 when no device row matches `deviceused`, so the IPV_Info query below then
        ' selects rows with ref=0.
        Dim dev_no1 As Integer = 0
        Dim reader As OleDbDataReader
        Dim tempcount As Integer
        Dim tempstr As String
        Dim tempstr1 As String
        Dim ipparts As String()
        Dim tempstr2 As String
        Dim j As Integer
        Dim tempstr3 As String
        Dim tempstr4 As String()
        Dim tempbuff As String
        ' Canned ND/ICMP block appended after every interface, whatever its state or data.
        Dim mtuinfo As String = ""
        Dim descinterface As String
        Dim ipaddress As String = ""

        tempbuff = ""
        tempstr = ""
        descinterface = ""
        mtuinfo = "MTU is 1500 bytes" & vbCrLf & "ICMP error messages limited to every 500 milliseconds" & vbCrLf & "ND advertised reachable time is 0 milliseconds" & vbCrLf & "ND advertised retransmit interval is 0 milliseconds" & vbCrLf & "ND router advertisements are sent every 200 seconds" & vbCrLf & "ND router advertisements live for 1800 seconds" & vbCrLf & "Hosts use stateles autoconfig for addresses."

        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        reader = cmd.ExecuteReader()  'Executing the query
        If (reader.HasRows) Then
            reader.Read()
            dev_no1 = reader(0) 'Getting the ref number from the table
        End If
        reader.Close()

        ' Column order matters: the loop reads index 0 as the global address, 1 as the prefix
        ' length, 2 as the interface id, 3 as the link-local address and 5 as the interface name.
        cmd = New OleDbCommand("select ip_fulladd,subnet_mask,interface_id,link_localaddr,ipv6_enable,int_name" &
                                   " from IPV_Info where ref=" & dev_no1, con)

        reader = cmd.ExecuteReader()  'Executing the query
        While reader.Read()
            ipaddress = ""
            tempstr1 = reader(0)
            tempstr3 = reader(3)

            descinterface = reader(5)
            ' Converts the stored interface name to the display form used in every interface
            ' heading.
            descinterface = functocheck_waninterfaces(descinterface)

            ' An interface counts as IPv6-enabled when at least one of its global or link-local
            ' addresses is assigned; only when both are "UA" does the disabled branch run.
            If (tempstr1 <> "UA" Or tempstr3 <> "UA") Then
                tempstr2 = "ipv6 is enabled"
                tempstr1 = reader(0)

                If (tempstr1 <> "UA") Then          'Extracting the Sub Net Mask Information
                    ' Turns the prefix length into a count of 16-bit groups to keep. For /64,
                    ' 64/16 = 4, so 2001:db8:1:2:0:0:0:5 gives "2001:db8:1:2". Assigning the
                    ' Double quotient to an Integer rounds it, so /60 becomes 4.
                    tempcount = reader(1) / 16

                    ipparts = Split(tempstr1, ":")
                    ' Each group is followed by a colon, so "2001:" "db8:" … builds up. The
                    ' trailing colon is stripped just below.
                    For j = 0 To (tempcount - 1)
                        ipaddress = ipaddress & ipparts(j) & ":"
                    Next
                    ipaddress = Left(ipaddress, Len(ipaddress) - 1)
                Else
                    ipaddress = "UA"         ' UA means Un Assigned
                End If

                ' A non-UA interface id means the address was built with EUI-64, so that tag
                ' follows the prefix length, as in "2001:db8:1:2/64 EUI-64".
                If reader(2) <> "UA" Then       ' If interface id is not UA
                    ipaddress = ipaddress & "/" & reader(1) & " EUI-64"
                Else
                    ipaddress = ipaddress & "/" & reader(1)
                End If

                tempstr3 = reader(3)
                ' Shortens the link-local address to its first group, "::" and groups five to
                ' eight, e.g. fe80:0:0:0:a:b:c:d becomes fe80::a:b:c:d. This branch also runs when
                ' only the global address is assigned, so an unassigned link_localaddr is shown
                ' as "UA".
                If tempstr3 <> "UA" Then
                    tempstr4 = Split(tempstr3, ":")
                    tempstr3 = tempstr4(0) & "::" & tempstr4(4) & ":" & tempstr4(5) & ":" & tempstr4(6) & ":" & tempstr4(7)
                End If
                ' Enabled interfaces are always reported as up, for both the interface and its
                ' line protocol.
                tempstr = "up"
                ' Each interface adds its own block to `tempbuff`, so the final text lists the
                ' interfaces in reader order.
                tempbuff = tempbuff & vbCrLf & descinterface & _
                    " is " & tempstr & "," & " line protocol is " & _
                    tempstr & vbCrLf & tempstr2 & "," & " link local address is " & _
                    tempstr3 & vbCrLf & "Global unicast address(es): " & _
                    reader(0) & "," & vbCrLf & "Subnet is " & _
                    ipaddress & vbCrLf & mtuinfo & vbCrLf & "! Lines omitted for brevity" & vbCrLf

            Else
                tempstr2 = "ipv6 is disabled"
                tempstr = "down"
                ' With IPv6 disabled, the "Subnet is" line shows the raw subnet_mask column. The
                ' link-local and global lines print the stored values unchanged.
                ipaddress = reader(1)

                tempbuff = tempbuff & vbCrLf & descinterface & _
                    " is " & tempstr & "," & " line protocol is " & _
                    tempstr & vbCrLf & tempstr2 & "," & " link local address is " & _
                    reader(3) & vbCrLf & "Global unicast address(es): " & _
                    reader(0) & "," & vbCrLf & "Subnet is " & _
                    ipaddress & vbCrLf & mtuinfo & vbCrLf & "! Lines omitted for brevity" & vbCrLf
            End If

        End While

        reader.Close()

        ' Replaces any earlier output; if no interfaces are found, only line breaks remain.
        buffer1 = tempbuff & vbCrLf

    End Sub

#End Region

    Private Sub disp_switch_portsecuritydet(port_num As String)
        Dim tempstr As String = ""
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim shutvalue As Boolean
        Dim devideat1 As Integer
        Dim lastsrcstr As String
        Dim violvalue As String
        Dim aging_time As Integer
        Dim portSecurity As String = ""
        Dim portstsec As String = ""
        Dim grepvalue As String
        Dim macaddress As String

        ' Switch reference used as the `ref` key in port_security.
        devideat1 = functoret_switchdevind()

        ' The port is passed as a parameter, while `ref` is concatenated into the SQL text as an
        ' integer.
        cmd = New OleDbCommand("select * from port_security where ref=" & devideat1 & " and port=?", con)
        cmd.Parameters.AddWithValue("@port", If(port_num, ""))

        reader = cmd.ExecuteReader()                     'Executing the query
        ' Every matching row overwrites `tempstr`, so only the last row appears. With no rows,
        ' `buffer1` ends up as a bare line break.
        While reader.Read()

            'Last source MAC Address
            lastsrcstr = reader(1)
            ' An unassigned last-source MAC is shown as the all-zero MAC in dotted form.
            If lastsrcstr = "UA" Then
                lastsrcstr = "0000.0000.0000"
            End If
            'Violation
            violvalue = reader(2)
            ' An unset violation mode is reported as "shutdown".
            If violvalue = "UA" Then
                violvalue = "shutdown"
            End If
            'Working of the Security
            shutvalue = reader(3)
            ' Column 3 is read as a Boolean flag that sets both the security state and the port
            ' status text.
            If shutvalue = True Then
                portSecurity = "Enabled"
                portstsec = "Secure-up"
            ElseIf shutvalue = False Then
                portSecurity = "Disabled"
                portstsec = "Secure-down"
            End If
            'Maximum MAC Addresses
            macaddress = reader(4)
            ' An unset maximum is shown as 1.
            If macaddress = "UA" Then
                macaddress = "1"
            End If
            grepvalue = reader(5)
            ' The sticky column is reduced to a count: "UA" shows 0 and any other stored value
            ' shows 1.
            If grepvalue = "UA" Then
                grepvalue = "0"
            Else
                grepvalue = "1"
            End If

            ' Aging time comes from column 7; column 6 is not read.
            aging_time = reader(7)
            ' Aging type, static aging, total/configured MAC counts and the violation count are
            ' fixed text; only the fields read above change.
            tempstr = "Port Security " & Space(13) & ": " & portSecurity & vbCrLf & "Port Status " & Space(15) & ": " & portstsec & vbCrLf & "Violation Mode " & Space(12) & ": " & violvalue & vbCrLf & "Aging Time " & Space(16) & ": " & aging_time & " Mins" & vbCrLf & "Aging Type " & Space(16) & ": Absolute" & vbCrLf & "SecureStatic Address Aging : Enabled" & vbCrLf & "Maximum MAC Addresses      : " & macaddress & vbCrLf & "Total MAC Addresses        : 0" & vbCrLf & "Configured MAC Addresses   : 0" & vbCrLf & "Sticky MAC Addresses       : " & grepvalue & vbCrLf & "Last Source Address        : " & lastsrcstr & vbCrLf & "Security Violation Count   : 0"
        End While

        reader.Close()
        buffer1 = tempstr & vbCrLf
    End Sub

#Region "switch--->VLAN--->vlan info"
    Private Sub disp_switch_vlandet1(int_vlannum As Integer)
        Dim vlanstring2 As String = ""
        Dim vlanstring3 As String = ""
        Dim vlanstring4 As String = ""
        Dim tempbuff As String = ""
        Dim deviceid As Integer
        Dim vtpmode As String

        ' Same switch index that the builders use as `ref_dev` when querying vlan_info.
        deviceid = functoret_switchdevind() 'For getting the id of switch
        vtpmode = findvtpmode(deviceused)

        'Getting the buffer with header
        tempbuff = "VLAN  NAME    " & Space(28) & "Status  Ports"
        tempbuff = tempbuff & vbCrLf & "----------------------------------------------------------------------------------------------"

        ' Exactly one builder runs for a recognised VTP mode. The other two strings stay empty,
        ' which leaves blank lines under the header; an unrecognised mode prints only the header.
        If vtpmode = "transparent" Then
            vlanstring2 = functoret_vlantransmode1(deviceid, int_vlannum)

        ElseIf vtpmode = "server" Then
            vlanstring3 = functoret_vlanservmode1(deviceid, int_vlannum)

        ElseIf vtpmode = "client" Then
            vlanstring4 = functoret_vlanclientmode1(deviceid, int_vlannum)

        End If

        tempbuff = tempbuff & vbCrLf & vlanstring2 & vbCrLf & vlanstring3 & vbCrLf & vlanstring4

        buffer1 = tempbuff & vbCrLf
    End Sub


    ' For getting the vlan data by transparent mode
    Private Function functoret_vlantransmode1(ByVal dev_ind As Integer, ByVal int_vlannum As Integer) As String
        ' Built up as the formatted VLAN line and returned as the function result.
        Dim IP As String
        Dim comm As OleDbCommand
        Dim objadapter As OleDbDataAdapter
        Dim objdatareader As OleDbDataReader
        Dim tablevlan As DataTable
        Dim fun_str As String
        Dim j As Integer
        Dim colv1 As String
        Dim count As Integer
        Dim i As Integer
        Dim interface_vl As String
        Dim vlanstring1 As String = ""
        Dim porttst As Integer = 0
        Dim tempcount As Integer = 0

        j = 0
        i = 0
        tablevlan = New DataTable()
        IP = ""
        ' Only the first matching row is used below, even if more rows share this VLAN number.
        comm = New OleDbCommand("select * from vlan_info where ref_dev = " & dev_ind & " and vlan_num=" & int_vlannum, con)

        objdatareader = comm.ExecuteReader()  'Executing the query
        If (objdatareader.HasRows) Then
            objdatareader.Read()
            porttst = objdatareader(0) 'Getting the ref number from the table
            colv1 = objdatareader(1)
            ' An unnamed VLAN gets a default name zero-padded to four digits. For VLAN 10, Len is
            ' 2, so the loop runs for 2 and 3, giving "0010" and then "VLAN0010". A 4-digit id
            ' skips the loop.
            If colv1 = "UA" Then
                colv1 = porttst
                count = Len(colv1)
                For j = count To 3
                    colv1 = "0" + colv1
                Next
                colv1 = "VLAN" & colv1
            End If

            ' Checks FastEthernet0/1 to 0/12. Each port's VLAN is stored in the variables table
            ' under the key "FastEthernet0/<n>_vlan", in a column named after the device.
            For j = 1 To 12
                interface_vl = "FastEthernet0/" & j & "_vlan"
                objadapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & interface_vl & "' ", con)

                objadapter.Fill(tablevlan)


                ' Only the first returned row is examined (outer Exit For), and within it only the
                ' column whose name matches `deviceused`, compared case-insensitively.
                For Each Temprdr As DataRow In tablevlan.Rows
                    For Each col As DataColumn In tablevlan.Columns

                        If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            tempcount = Temprdr(col)
                            If tempcount = porttst Then
                                ' `i` counts ports already listed. When it reaches 5, 9, 13 and so
                                ' on, the next port starts a new line indented 50 spaces, so the
                                ' 6th, 10th and 14th ports each begin a fresh line.
                                If ((i Mod 4 = 1) And i > 4) Then
                                    vlanstring1 = vlanstring1 & "," & vbCrLf & Space(50) & "fa0/" & j

                                Else
                                    vlanstring1 = vlanstring1 & "," & "fa0/" & j

                                End If
                                i = i + 1
                            End If

                            Exit For

                        End If

                    Next

                    Exit For
                Next

                ' Fill appends to the reused table, so rows are cleared here to keep each port's
                ' lookup separate.
                tablevlan.Rows.Clear()
            Next

            If (vlanstring1 <> "") Then
                ' Every port was added with a leading comma, so the first character is removed:
                ' ",fa0/1,fa0/2" becomes "fa0/1,fa0/2".
                vlanstring1 = Right(vlanstring1, Len(vlanstring1) - 1) 'For getting the string by removing previous comma
            End If

            ' Pads the VLAN id to a 6-character column and the name to 36, to line up with the
            ' header. VLAN 10 named "VLAN0010" gives "10" plus 4 spaces, then the name plus 28
            ' spaces, then "active" and the ports.
            IP = IP & vbCrLf & porttst & Space(6 - Len(CStr(porttst))) & colv1 & Space(36 - Len(colv1)) & "active  " & vlanstring1 & vbCrLf


            IP = IP & vbCrLf

        End If

        objdatareader.Close()

        fun_str = IP

        Return fun_str
    End Function

    ' For getting the vlan data by server mode
    Private Function functoret_vlanservmode1(ByVal dev_ind As Integer, ByVal int_vlannum As Integer) As String
        Dim IP As String
        Dim comm As OleDbCommand
        Dim objadapter As OleDbDataAdapter
        Dim objdatareader As OleDbDataReader
        Dim tablevlan As DataTable
        Dim fun_str As String
        Dim j As Integer
        Dim colv1 As String
        Dim count As Integer
        Dim i As Integer
        Dim interface_vl As String
        Dim vlanstring1 As String = ""
        Dim porttst As Integer = 0
        Dim tempcount As Integer = 0

        j = 0
        i = 0
        tablevlan = New DataTable()
        IP = ""
        comm = New OleDbCommand("select * from vlan_info where ref_dev = " & dev_ind & " and vlan_num=" & int_vlannum, con)

        objdatareader = comm.ExecuteReader()  'Executing the query
        If (objdatareader.HasRows) Then
            objdatareader.Read()
            porttst = objdatareader(0) 'Getting the ref number from the table
            colv1 = objdatareader(1)
            If colv1 = "UA" Then
                colv1 = porttst
                count = Len(colv1)
                For j = count To 3
                    colv1 = "0" + colv1
                Next
                colv1 = "VLAN" & colv1
            End If

            For j = 1 To 12
                interface_vl = "FastEthernet0/" & j & "_vlan"
                objadapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & interface_vl & "' ", con)

                objadapter.Fill(tablevlan)


                For Each Temprdr As DataRow In tablevlan.Rows
                    For Each col As DataColumn In tablevlan.Columns

                        If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            tempcount = Temprdr(col)
                            If tempcount = porttst Then
                                If ((i Mod 4 = 1) And i > 4) Then
                                    vlanstring1 = vlanstring1 & "," & vbCrLf & Space(50) & "fa0/" & j

                                Else
                                    vlanstring1 = vlanstring1 & "," & "fa0/" & j

                                End If
                                i = i + 1
                            End If

                            Exit For

                        End If

                    Next

                    Exit For
                Next

                tablevlan.Rows.Clear()
            Next

            If (vlanstring1 <> "") Then
                vlanstring1 = Right(vlanstring1, Len(vlanstring1) - 1) 'For getting the string by removing previous comma
            End If
            IP = IP & vbCrLf & porttst & Space(6 - Len(CStr(porttst))) & colv1 & Space(36 - Len(colv1)) & "active  " & vlanstring1 & vbCrLf

            vlanstring1 = ""
        End If

        objdatareader.Close()

        ' Unlike the transparent-mode builder, this trailing line break is added after the reader
        ' closes, so it is returned even when the VLAN has no row.
        IP = IP & vbCrLf

        fun_str = IP

        Return fun_str
    End Function

    ' For getting the vlan data by client mode
    Private Function functoret_vlanclientmode1(ByVal dev_ind As Integer, ByVal int_vlannum As Integer) As String
        Dim IP As String = ""
        Dim comm As OleDbCommand
        Dim objdatareader As OleDbDataReader
        Dim fun_str As String
        Dim colv1 As String
        Dim count As Integer
        Dim vlanstring1 As String = ""
        Dim porttst As Integer = 0
        Dim i As Integer

        comm = New OleDbCommand("select * from vlan_info where ref_dev = " & dev_ind & " and vlan_num=" & int_vlannum, con)

        objdatareader = comm.ExecuteReader()  'Executing the query
        While objdatareader.Read()
            porttst = objdatareader(0) 'Getting the ref number from the table
            colv1 = objdatareader(1)
            If colv1 = "UA" Then
                colv1 = porttst
                count = Len(colv1)
                ' Same default-name padding as the other builders: VLAN 5 becomes "VLAN0005".
                For i = count To 3
                    colv1 = "0" + colv1
                Next
                colv1 = "VLAN" & colv1
            End If

            ' `vlanstring1` is never filled here, so each line ends after "active  ".
            IP = IP & vbCrLf & porttst & Space(6 - Len(CStr(porttst))) & colv1 & Space(36 - Len(colv1)) & "active  " & vlanstring1 & vbCrLf

            vlanstring1 = ""
        End While

        objdatareader.Close()

        IP = IP & vbCrLf

        fun_str = IP

        Return fun_str
    End Function

#End Region

    ''' <summary>
    ''' Maps the parsed tokens to a canonical IPv6 show-query string. Each branch needs `cmndvalue1`
    ''' = "ipv6" and an empty `scmds(1)`, and `scmds(2)` picks the subcommand. If nothing matches,
    ''' the incoming `showquery` is returned unchanged.
    ''' </summary>
    Private Function functo_retipv6det(showquery As String)
        'Ipv6 Commands
        '"show Router ipv6 interface" --------- All the ipv6 interfaces brief statistics.

        If cmndvalue1 = "ipv6" And scmds(2) = "interface" And scmds(1) = "" And scmds(3) <> "brief" Then
            ' Any third token other than "brief", including an empty one, selects the
            ' per-interface form, which is qualified by `interface_type`.
            showquery = "show Router ipv6 interface " & interface_type

        ElseIf cmndvalue1 = "ipv6" And scmds(2) = "interface" And scmds(1) = "" And scmds(3) = "brief" Then
            showquery = "show Router ipv6 interface brief"

            '"show Router ipv6 protocols" --------- Any launched configured protocols details will be shown like, Routing Process, static etc.
        ElseIf cmndvalue1 = "ipv6" And scmds(2) = "rip" And scmds(1) = "" Then
            showquery = "show Router ipv6 rip"

        ElseIf cmndvalue1 = "ipv6" And scmds(2) = "protocols" And scmds(1) = "" Then
            showquery = "show Router ipv6 protocols"

            '"show Router ipv6 ospf" --------- Ospfv3 outputs (Aka OspfV3)
        ElseIf cmndvalue1 = "ipv6" And scmds(2) = "ospf" And scmds(1) = "" Then
            showquery = "show Router ipv6 ospf"

            '"show Router ipv6 route" --------- Router ipv6 routing table details
        ElseIf cmndvalue1 = "ipv6" And scmds(2) = "route" And scmds(1) = "" And scmds(3) = "" Then
            ' A plain route listing needs an empty third token; "static" selects the static-only
            ' form below, and any other third token matches no branch.
            showquery = "show Router ipv6 route"

        ElseIf cmndvalue1 = "ipv6" And scmds(2) = "route" And scmds(1) = "" And scmds(3) = "static" Then
            showquery = "show Router ipv6 route static"
        End If

        Return showquery

    End Function


#Region "Show ip bgp route-map"
    Private Sub disp_routemap_detail()
        Dim cmd As OleDbCommand
        Dim curr_ref As Integer
        Dim reader As OleDbDataReader
        Dim tempstr1 As String = ""
        Dim tempstr As String
        Dim tempstr3 As String = ""
        Dim tempstr4 As String = ""

        ' The BGP-specific device id is used as the `ref` key in rout_map_tbl.
        curr_ref = findbgpnegdevid(deviceused)

        cmd = New OleDbCommand("select * from rout_map_tbl where ref=" & curr_ref, con)

        reader = cmd.ExecuteReader()  'Executing the query
        ' Only the first route-map row is shown. With no rows, `buffer1` becomes just a line
        ' break.
        If (reader.HasRows) Then
            reader.Read()

            ' Column 11 holds the permit/deny flag, and column 12 supplies the sequence number in
            ' the heading.
            If reader(11) = True Then
                tempstr = "permit"
            Else
                tempstr = "deny"
            End If
            tempstr3 = reader(2)
            ' Both the match and the set interfaces (columns 2 and 5) are converted to display
            ' form before printing.
            tempstr3 = functocheck_waninterfaces(tempstr3)

            tempstr4 = reader(5)
            tempstr4 = functocheck_waninterfaces(tempstr4)

            ' Match clauses come from columns 3, 4, 1 and the match interface. Set clauses come
            ' from the set interface and columns 6 to 9, in the order shown.
            tempstr1 = "route-map " & reader(0) & ", " & tempstr & ", sequence " & reader(12) & vbCrLf & "  Match clauses:" & vbCrLf & "    ip address (access-lists): " & reader(3) & vbCrLf & "    Metric " & reader(4) & vbCrLf & "    ip next-hop " & reader(1) & vbCrLf & "    interface " & tempstr3 & vbCrLf & "  Set clauses:" & vbCrLf & "    interface " & tempstr4 & vbCrLf & "    ip nexthop " & reader(6) & vbCrLf & "    Metric " & reader(7) & vbCrLf & "    weight " & reader(8) & vbCrLf & "    local preference " & reader(9)

        End If

        reader.Close()

        buffer1 = tempstr1 & vbCrLf

    End Sub
#End Region

End Module
