' Builds plain-text status listings for a simulated switch or router, such as MAC tables, trunk
' ports, DHCP bindings, NAT translations and OSPF interfaces, by querying the shared OleDb
' connection con. Each display routine leaves its finished text in the module-level buffer1 and
' returns nothing. Per-device settings live in the table named by rvblestble as one row per
' Config_Variable and one column per device. A value is read from the first matching row, in the
' column whose name equals deviceused, ignoring case. The device lookups filter on deviceused, and
' a Nothing value is passed as an empty string.
Imports System.Data.OleDb

Partial Module modcon

    ''global values
    ''''''''''''''''''''''''

    Private Function functoret_trunkmode() As String()
        ' Collects the trunk operational mode of ports FastEthernet0/1 to 0/12 into a 12-slot
        ' array, indexes 0 to 11, where slot inde always equals temp - 1. For example, temp = 3
        ' queries "FastEthernet0/3_trunk_opmode" and stores into strarr(2). A port with no row, or
        ' a table with no column named after deviceused, leaves its slot as Nothing.
        Dim adap As OleDbDataAdapter
        Dim dt As New DataTable
        Dim strarr(11) As String
        Dim temstring As String = ""
        Dim inde As Integer = 0
        Dim temp As Integer = 1

        Do
            temstring = "FastEthernet0/" & temp & "_trunk_opmode"
            adap = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & temstring & "' ", con)
            adap.Fill(dt)
            For Each row As DataRow In dt.Rows
                'display field values of this row.
                For Each col As DataColumn In dt.Columns
                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        strarr(inde) = row(col)
                        Exit For
                    End If
                Next 'for each column
                ' Only the first returned row is used; any further rows for the same variable are
                ' ignored.
                Exit For
            Next

            inde = inde + 1
            ' Fill appends to dt, so without clearing, the next port's loop would read this port's
            ' row first.
            dt.Rows.Clear()
            temp = temp + 1
        Loop While temp <= 12

        Return strarr

    End Function

    ''' <summary>
    ''' Returns the first column of the device row matching deviceused, trying the table named by
    ''' rdevtble first and then the device table. If neither has a match, retval keeps its default
    ''' of 0.
    ''' </summary>
    Private Function functoret_switchdevind() As Integer

        Dim cmd As OleDbCommand
        Dim dat2 As OleDbDataReader
        Dim retval As Integer

        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & _
        rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dat2 = cmd.ExecuteReader()

        If dat2.HasRows Then
            dat2.Read()
            retval = dat2(0)
        Else
            ' The first reader is closed here because dat2 is about to be reassigned to the
            ' fallback query's reader.
            dat2.Close()
            cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
            cmd.Parameters.AddWithValue("@Device_Name", If(deviceused, ""))
            dat2 = cmd.ExecuteReader()
            If dat2.HasRows Then
                dat2.Read()
                retval = dat2(0)
            End If
        End If
        dat2.Close()

        Return retval
    End Function
#Region "Verification-2and3"
    ''' <summary>
    ''' Lists every row of mac_addr, padding columns with spaces so that each field starts at a
    ''' fixed position. Then it appends a total taken from a separate count query.
    ''' </summary>
    Private Sub disp_switch_macaddtbldet()
        Dim cmd As OleDbCommand
        Dim data As OleDbDataReader
        Dim x, numofadd As Integer
        Dim vlantext, addr, type As String
        Dim portname As String
        Dim buffer As String
        x = FreeFile()
        buffer = "MAC Address Table" + vbCrLf
        buffer = buffer + "-----------------------------------------" + vbCrLf
        buffer = buffer + "Vlan    Mac Address       Type    Ports" + vbCrLf
        buffer = buffer + "-----------------------------------------"
        cmd = New OleDbCommand("select * from mac_addr", con)
        data = cmd.ExecuteReader
        Do While data.Read
            ' x is reused here for the VLAN value, replacing the FreeFile result assigned earlier.
            x = data(0)
            addr = data(1)
            type = data(2)
            portname = data(3)
            ' The widths are 8, 18 and 8. A VLAN of "10" gets 6 spaces, so the address always
            ' starts at character 9, and the type starts at character 27.
            vlantext = x & Space(8 - Len(CStr(x))) & addr & Space(18 - Len(addr)) & type & Space(8 - Len(type)) & portname
            buffer = buffer & vbCrLf & vlantext
        Loop
        data.Close()
        ' count(mac_addr) counts only non-null mac_addr values, so the total can differ from the
        ' number of lines listed.
        cmd = New OleDbCommand("select count(mac_addr) from mac_addr", con)
        data = cmd.ExecuteReader
        data.Read()
        numofadd = data(0)
        data.Close()
        buffer = buffer & vbCrLf & "Total Mac Addresses for this criterion:" & numofadd
        buffer1 = buffer & vbCrLf
    End Sub

    ''' <summary>
    ''' pnum is appended directly after "FastEthernet" and "Fa", so it must carry the slot prefix:
    ''' "0/3" gives "FastEthernet0/3_trunk_opmode" and "Name: Fa0/3". Only the administrative and
    ''' operational modes come from the database; every other line is fixed text.
    ''' </summary>
    Private Sub disp_switch_portdet(ByVal pnum)
        Dim buffer As String
        Dim opmodest As String = ""
        Dim admdest As String = ""
        Dim adap As OleDbDataAdapter
        Dim dt As New DataTable
        Dim queri As String

        queri = "FastEthernet" & pnum & "_trunk_opmode"
        adap = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ? ", con)
        adap.SelectCommand.Parameters.AddWithValue("@Config_Variable", queri)
        adap.Fill(dt)
        For Each row As DataRow In dt.Rows
            'display field values of this row.
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    opmodest = row(col)
                    Exit For
                End If
            Next 'for each column
            Exit For
        Next
        ' Clearing is required before the second Fill; otherwise the admode loop would read the
        ' leftover opmode row first.
        dt.Rows.Clear()
        queri = "FastEthernet" & pnum & "_trunk_admode"
        adap = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ? ", con)
        adap.SelectCommand.Parameters.AddWithValue("@Config_Variable", queri)
        adap.Fill(dt)
        For Each row As DataRow In dt.Rows
            'display field values of this row.
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    admdest = row(col)
                    Exit For
                End If
            Next 'for each column
            Exit For
        Next
        buffer = "Name: Fa" & pnum & vbCrLf & _
                 "Switchport: Enabled" & vbCrLf & _
                 "Administrative mode: " & admdest & vbCrLf & _
                 "Operational mode: " & opmodest & vbCrLf & _
                 "Administrative Trunking Encapsulation: dot1q" & vbCrLf & _
                 "Negotiation of Trunking: On" & vbCrLf & _
                 "Access Mode VLAN: 1 (default)" & vbCrLf & _
                 "Trunking Native Mode VLAN: 1 (default)" & vbCrLf & _
                 "Trunking VLANs Enabled: ALL" & vbCrLf & _
                 "Pruning VLANs Enabled: 2-1001" & vbCrLf & _
                 "Protected: false" & vbCrLf & _
                 "Voice vlan: none (Inactive)" & vbCrLf & _
                 "Appliance trust: none"
        buffer1 = buffer & vbCrLf
    End Sub

    ''' <summary>
    ''' Builds four trunk tables in one pass over ports 1 to 12. A port is listed only when its
    ''' operational mode value equals "trunk", and its line in each table uses fixed values. Ports
    ''' in any other mode are skipped entirely.
    ''' </summary>
    Private Sub disp_switcginterfacetrunkdet()
        Dim buff1 As String = ""
        Dim buff2 As String = ""
        Dim buff3 As String = ""
        Dim x As Integer
        Dim opemo, portname As String
        Dim adap As OleDbDataAdapter
        Dim dt As New DataTable
        buffer1 = "Port    Mode    Enacpsulation    Status    Native vlan"
        buff1 = "Port    vlans allowed on trunk"
        buff2 = "Port    vlans allowed and active in management domain "
        buff3 = "Port    vlans in spanning tree forwarding state and not pruned"
        For x = 1 To 12
            ' int_port is module-level state, so after this loop it holds the variable name for
            ' port 12.
            int_port = "FastEthernet0/" & x & "_trunk_opmode"
            adap = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & int_port & "' ", con)
            adap.Fill(dt)
            For Each row As DataRow In dt.Rows
                'display field values of this row.
                For Each col As DataColumn In dt.Columns
                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        opemo = row(col)
                        If StrComp(opemo, "trunk") = 0 Then
                            portname = "fa0/" & x
                            buffer1 = buffer1 & vbCrLf & portname & Space(8 - Len(portname)) & "on      802.1q" & _
                             Space(17 - Len("802.1q")) & "trunking      1"

                            buff1 = buff1 & vbCrLf & portname & Space(8 - Len(portname)) & _
                             "1-4094"
                            buff2 = buff2 & vbCrLf & portname & Space(8 - Len(portname)) & _
                           "1"
                            buff3 = buff3 & vbCrLf & portname & Space(8 - Len(portname)) & _
                           "1"
                        End If
                        Exit For
                    End If
                Next 'for each column
                Exit For
            Next

            dt.Rows.Clear()
        Next
        ' The three secondary tables follow the main table held in buffer1, each separated by a
        ' blank line.
        buffer1 = buffer1 & vbCrLf & vbCrLf & buff1 & vbCrLf & vbCrLf & buff2 & vbCrLf & vbCrLf & buff3 & vbCrLf
    End Sub

    ''' <summary>
    ''' Takes the device's first column as refno, then reads its first dhcp_info_tbl row whose
    ''' dhcp_type is not 'UA'. Bindings are listed only when that type is exactly "server". If the
    ''' device is not found, refno stays 0 and the query uses ref=0. If no DHCP row matches, buffer1
    ''' becomes just a line break.
    ''' </summary>
    Private Sub disp_dhcp_info()
        Dim cmd As OleDbCommand
        Dim dat1, dat2 As OleDbDataReader
        Dim refno As Integer
        Dim dhcptype As String
        Dim lease As Integer
        Dim lea As String ' for automatic/adminstrative
        Dim leasexp As String
        Dim buffer As String
        buffer = ""

        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dat1 = cmd.ExecuteReader()
        If dat1.HasRows Then
            dat1.Read()
            refno = dat1(0)
        End If
        dat1.Close()
        cmd = New OleDbCommand("select dhcp_type,lease from dhcp_info_tbl where ref=" & refno & " and dhcp_type<>'UA'", con)
        dat1 = cmd.ExecuteReader()
        If dat1.HasRows Then
            dat1.Read()
            dhcptype = dat1(0)
            lease = dat1(1)
            ' A stored lease of 0 is shown as 1 day, so 0 gives "1 day(s)" while 7 gives "7
            ' day(s)". Both branches label the type "Automatic".
            If lease = 0 Then
                lease = 1
                leasexp = lease & " day(s)"
                lea = "Automatic"
            Else
                leasexp = lease & " day(s)"
                lea = "Automatic"
            End If
            If StrComp(dhcptype, "server") = 0 Then
                buffer = "IP Address        Hardware Address  Lease expiration  Type"
                ' The server lists every address record whose next_hop_dev is this device and
                ' whose ip_add is not 'UA'. Each record shares the one lease text read above.
                cmd = New OleDbCommand("select ip_add,mac_addr from dhcp_info_tbl where ip_add<>'UA'and next_hop_dev=?", con)
                cmd.Parameters.AddWithValue("@next_hop_dev", If(deviceused, ""))
                dat2 = cmd.ExecuteReader
                Do While dat2.Read
                    buffer = buffer & vbCrLf & dat2(0) & Space(18 - Len(dat2(0))) & dat2(1) & Space(18 - Len(dat2(1))) & leasexp & Space(18 - Len(leasexp)) & lea
                Loop
                dat2.Close()
            End If
        End If
        dat1.Close()
        buffer1 = buffer & vbCrLf
    End Sub

    ''' <summary>
    ''' Lists the NAT translations joined to this device by dev_no = ref. It then adds one summary
    ''' line that takes its pool name from nat_pool and its access list from access_list, both keyed
    ''' by the device number.
    ''' </summary>
    Private Sub disp_routernattransdet()
        Dim cmd As OleDbCommand
        Dim dat As OleDbDataReader
        Dim arr(3) As String
        Dim buffer As String = ""
        Dim count As Integer = 0
        Dim acc, poolname As String
        acc = ""
        poolname = ""
        cmd = New OleDbCommand("SELECT [" & tbl_nat_inout & "].[inside_global]," & _
            "[" & tbl_nat_inout & "].[inside_local],[" & tbl_nat_inout & "].[outside_local],[" & tbl_nat_inout & "].[outside_global] FROM " & _
        tbl_nat_dev & " INNER JOIN " & tbl_nat_inout & " ON [" & tbl_nat_dev & "].[dev_no]=[" & tbl_nat_inout & "].[ref] where [" & tbl_nat_dev & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dat = cmd.ExecuteReader

        buffer = "Pro    Inside global     Inside local      Outside local     Outside global"
        Do While dat.Read
            For cn As Integer = 0 To 3
                ' A stored "UA" is displayed as "---". Any other value is copied as it is into the
                ' matching column.
                If dat(cn) = "UA" Then
                    arr(cn) = "---"
                Else
                    arr(cn) = dat(cn)
                End If
            Next
            buffer = buffer & vbCrLf & "---    " & arr(0) & Space(18 - Len(arr(0))) & arr(1) & Space(18 - Len(arr(1))) & arr(2) & Space(18 - Len(arr(2))) & arr(3)
        Loop
        dat.Close()
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " &
        rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dat = cmd.ExecuteReader()
        If dat.HasRows Then
            dat.Read()
            ' count holds the device number here, not a tally; it stays 0 when the device is not
            ' found.
            count = dat(0)
        End If
        dat.Close()
        cmd = New OleDbCommand("select * from access_list where ref_devce = " & count, con)
        dat = cmd.ExecuteReader()
        If dat.HasRows Then
            dat.Read()
            ' Only the first access_list row is used, and its second column supplies the text.
            acc = dat(1)
        End If
        dat.Close()
        cmd = New OleDbCommand("select * from nat_pool where dev_ref=" & count, con)
        dat = cmd.ExecuteReader()
        If dat.HasRows Then
            dat.Read()
            poolname = dat(1)
            ' The pool name fills the Inside global column and the access list fills Inside local.
            ' The line is added only when a pool exists; acc stays empty if there is no access
            ' list.
            buffer = buffer & vbCrLf & "---    " & poolname & Space(18 - Len(poolname)) & acc & Space(18 - Len(acc)) & "---" & Space(15) & "---"
        End If
        dat.Close()
        buffer1 = buffer & vbCrLf
    End Sub
    ''' <summary>
    ''' Walks the device's interfaces from int_device joined to int_det and writes one block per
    ''' interface. Each block combines the status columns 7 and 8 with values fetched from the OSPF
    ''' tables named by osdevtble and osiptbl. The displayed interface name goes through
    ''' functocheck_waninterfaces.
    ''' </summary>
    Private Sub disp_routerospfinterface()
        Dim cmd, cmd1 As OleDbCommand
        Dim dat, dat1 As OleDbDataReader
        Dim ipadd As String
        Dim buffer, netmask As String
        Dim area As Integer
        buffer = ""

        ipadd = ""
        netmask = ""
        Dim originamed As String = ""
        cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ?", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dat = cmd.ExecuteReader()
        Do While dat.Read()
            originamed = dat(3)
            originamed = functocheck_waninterfaces(originamed)
            cmd1 = New OleDbCommand("SELECT * FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[int_name] = ? ", con)
            cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            ' The lookup uses the raw name in column 3, not the converted originamed, so it
            ' matches the name as stored.
            cmd1.Parameters.AddWithValue("@int_name", Convert.ToString(dat(3)))
            dat1 = cmd1.ExecuteReader()
            ' When no OSPF row matches, netmask and area keep the previous interface's values, or
            ' their initial values for the first interface.
            If dat1.HasRows Then
                dat1.Read()
                ipadd = dat1(2)
                netmask = dat1(10)
                area = dat1(22)
            End If
            dat1.Close()
            buffer = buffer & originamed & " is " & dat(7) & " , line protocol is " & dat(8) & vbCrLf & "Internet address is " & netmask & vbCrLf & "Area is " & area & vbCrLf & "Process ID is 1, Router Id is $device_id , Network type is POINT_TO_POINT, Cost:1562" & vbCrLf
        Loop
        dat.Close()

        buffer1 = buffer
    End Sub

#End Region

End Module
