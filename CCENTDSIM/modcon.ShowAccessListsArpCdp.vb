' Builds router-style text reports from an OLE DB database for the device named in deviceused:
' access lists (standard, extended and named), the ARP table, CDP neighbours, per-interface CDP
' settings and CDP traffic counters. Each disp_ routine looks up the device, reads rows from fixed
' tables or from tables whose names are held in rdevtble, riptbl and rvblestble, and formats
' fixed-width lines. It then writes the finished report into buffer1, replacing earlier content.
' The shared connection con must be open before any routine runs, and the table-name fields must
' hold valid table names because they are spliced straight into the SQL.
Imports System.Data.OleDb

Module modcon
    ''' <summary>
    ''' Shared connection used by every query in this module; opening and closing it happens
    ''' elsewhere.
    ''' </summary>
    Public con As OleDbConnection
    ''' <summary>
    ''' Name of the configuration-variables table read by fetchcdpsend and fetchcdpholdtime, where
    ''' each device has its own column.
    ''' </summary>
    Public rvblestble As String
    Public rdevtble As String
    Public riptbl As String
    Public deviceused As String
    Public interface_type As String
    ''' <summary>
    ''' Module-level rather than local, so it keeps the last wildcard read by disp_routeracclistdet
    ''' after that routine returns.
    ''' </summary>
    Dim wild_mask As String
    ''' <summary>
    ''' Output slot: each disp_ routine leaves its finished report here, ending in a line break.
    ''' </summary>
    Public buffer1 As String

    ''' <summary>
    ''' Collects standard-list entries, then appends the extended and named lists for the same
    ''' device. buffer1 is written only when the combined text is not blank; otherwise it keeps its
    ''' earlier value.
    ''' </summary>
    Private Sub disp_routeracclistdet()
        Dim acc_no As Integer
        Dim src_ip As String
        Dim ref_dev As Integer
        Dim action As Boolean
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim std_acc_det As String
        Dim ext_acc_det As String
        Dim nam_acc_det As String

        std_acc_det = ""
        ext_acc_det = ""
        nam_acc_det = ""

        ' Resolves the device name to dev_no. If no row matches, ref_dev stays 0, and the later
        ' queries run with device 0.
        comm = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        comm.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        reader = comm.ExecuteReader()
        If (reader.HasRows) Then
            reader.Read()
            ref_dev = reader.Item(0)
        End If
        reader.Close()

        comm = New OleDbCommand("SELECT * FROM access_list where ref_devce = " & ref_dev, con)
        reader = comm.ExecuteReader()
        ' Each row gets its own "Standard IP access-list" header, so one list number with three
        ' rows prints three headers.
        While (reader.Read())
            acc_no = reader.Item(0)
            src_ip = reader.Item(1)
            wild_mask = reader.Item(2)
            ' In this table a True flag means deny and False means permit.
            action = CType(reader.Item(3), Boolean)
            Dim act As String
            If action = True Then
                act = "deny"
            Else
                act = "permit"
            End If
            If ((src_ip = "0.0.0.0") And (wild_mask = "255.255.255.255")) Then
                std_acc_det = std_acc_det & vbCrLf & "Standard IP access-list " & acc_no & "(compiled)"
                std_acc_det = std_acc_det & vbCrLf & act & " any"


            Else
                std_acc_det = std_acc_det & vbCrLf & "Standard IP access-list " & acc_no & "(compiled)"
                std_acc_det = std_acc_det & vbCrLf & act & " " & src_ip & "  wildcard bits " & wild_mask
            End If

        End While
        reader.Close()

        ext_acc_det = fetchextendedacclistdet(ref_dev)
        nam_acc_det = fetchnamedacclistdet(ref_dev)

        If ext_acc_det <> "" Then
            std_acc_det = std_acc_det & vbCrLf & ext_acc_det
        End If
        If nam_acc_det <> "" Then
            std_acc_det = std_acc_det & vbCrLf & nam_acc_det
        End If
        If Trim(std_acc_det) <> "" Then
            buffer1 = std_acc_det & vbCrLf
        End If
    End Sub

    ''' <summary>
    ''' Formats every Ext_Aclist row for the device as an "Extended IP access-list" header plus one
    ''' rule line. Rows are read by column position, so the table's column order must match items 0
    ''' through 11.
    ''' </summary>
    Private Function fetchextendedacclistdet(ByVal dev_id As Integer) As String
        Dim acc_id As Integer
        Dim permit_st As Boolean
        Dim deny_st As Boolean
        Dim src_ip As String
        Dim src_wild As String
        Dim oper_str As String
        Dim src_port As Integer
        Dim dst_ip As String
        Dim dst_wild As String
        Dim dst_port_nam As String
        Dim dst_port As Integer
        Dim proto As String
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim retstr As String
        Dim action As String
        Dim final_ext_str As String
        final_ext_str = ""
        action = ""

        comm = New OleDbCommand("select * from Ext_Aclist where ref_device = " & dev_id, con)
        reader = comm.ExecuteReader()
        While reader.Read
            acc_id = reader.Item(0)
            permit_st = CType(reader.Item(1), Boolean)
            deny_st = CType(reader.Item(2), Boolean)
            proto = reader.Item(3)
            src_ip = reader.Item(4)
            src_wild = reader.Item(5)
            oper_str = reader.Item(6)
            src_port = reader.Item(7)
            dst_ip = reader.Item(8)
            dst_wild = reader.Item(9)
            dst_port_nam = reader.Item(10)
            dst_port = reader.Item(11)
            ' Permit is checked first. If neither flag is set, action keeps the value from the
            ' previous row, or "" on the first row.
            If permit_st = True Then
                action = "permit"
            ElseIf deny_st = True Then
                action = "deny"
            End If
            ' Branch order matters: the both-any case must be tested before the one-sided cases,
            ' because those only look at some of the four fields.
            If ((src_ip = "0.0.0.0") And (src_wild = "255.255.255.255") And (dst_ip = "0.0.0.0") And (dst_wild = "255.255.255.255")) Then
                final_ext_str = final_ext_str & vbCrLf & "Extended IP access-list " & acc_id & vbCrLf & action & " " & proto & " any any"


            ElseIf src_ip = "0.0.0.0" And src_wild = "255.255.255.255" And dst_wild = "0.0.0.0" Then
                ' "UA" in the port-name column marks a rule with no port part, so only the address
                ' section is printed.
                If dst_port_nam <> "UA" Then
                    final_ext_str = final_ext_str & vbCrLf & "Extended IP access-list " & acc_id & vbCrLf & action & " " & proto & " any host " & dst_ip & " " & dst_port_nam & " " & dst_port
                ElseIf dst_port_nam = "UA" Then
                    final_ext_str = final_ext_str & vbCrLf & "Extended IP access-list " & acc_id & vbCrLf & action & " " & proto & " any host " & dst_ip
                End If
            ElseIf dst_ip = "0.0.0.0" And dst_wild = "255.255.255.255" And src_wild = "0.0.0.0" Then
                If dst_port_nam <> "UA" Then
                    final_ext_str = final_ext_str & vbCrLf & "Extended IP access-list " & acc_id & vbCrLf & action & " " & proto & " host " & src_ip & " any " & dst_port_nam & " " & dst_port
                ElseIf dst_port_nam = "UA" Then
                    final_ext_str = final_ext_str & vbCrLf & "Extended IP access-list " & acc_id & vbCrLf & action & " " & proto & " host " & src_ip & " any"
                End If
            ElseIf dst_ip = "0.0.0.0" And dst_wild = "255.255.255.255" And src_wild <> "0.0.0.0" Then
                If dst_port_nam <> "UA" Then
                    final_ext_str = final_ext_str & vbCrLf & "Extended IP access-list " & acc_id & vbCrLf & action & " " & proto & " " & src_ip & " " & src_wild & " any " & dst_port_nam & " " & dst_port
                ElseIf dst_port_nam = "UA" Then
                    final_ext_str = final_ext_str & vbCrLf & "Extended IP access-list " & acc_id & vbCrLf & action & " " & proto & " " & src_ip & " " & src_wild & " any"
                End If
            ElseIf dst_port_nam <> "UA" Then
                final_ext_str = final_ext_str & vbCrLf & "Extended IP access-list " & acc_id & vbCrLf & action & " " & proto & " " & src_ip & " " & src_wild & " " & dst_ip & " " & dst_wild & " " & dst_port_nam & " " & dst_port
            ElseIf dst_port_nam = "UA" Then
                final_ext_str = final_ext_str & vbCrLf & "Extended IP access-list " & acc_id & vbCrLf & action & " " & proto & " " & src_ip & " " & src_wild & " " & dst_ip & " " & dst_wild
            End If

        End While
        reader.Close()
        retstr = final_ext_str
        Return retstr

    End Function

    ''' <summary>
    ''' Formats the device's named access list. The list name comes from the first Namd_Aclist row,
    ''' and the entries come from Namd_Aclist_Det; every entry repeats that single name in its
    ''' header.
    ''' </summary>
    Private Function fetchnamedacclistdet(ByVal dev_id As Integer) As String
        Dim rvar As Integer
        Dim ref As String
        Dim permit_st As Boolean
        Dim deny_st As Boolean
        Dim comm1 As OleDbCommand
        Dim reader As OleDbDataReader
        Dim reader1 As OleDbDataReader
        Dim namdacc_det As String
        Dim namdacc_det1 As String
        Dim src_ip As String
        Dim src_wild As String
        Dim dst_ip As String
        Dim dst_wild As String
        Dim src_port As String
        Dim src_port_no As String
        Dim proto As String
        Dim dst_port_nam As String
        Dim action As String
        Dim dst_port As String
        namdacc_det = ""
        src_ip = ""
        ref = ""
        action = ""

        comm1 = New OleDbCommand("select * from Namd_Aclist where ref_dev =" & dev_id, con)
        reader1 = comm1.ExecuteReader
        If reader1.HasRows Then
            reader1.Read()
            ' Only the first matching row is read, so a device with several named lists shows
            ' every entry under the first list's name. With no row, ref stays "".
            ref = reader1.Item(0)
        End If
        reader1.Close()
        comm1 = New OleDbCommand("select * from Namd_Aclist_Det where ref_dev = " & dev_id, con)
        reader = comm1.ExecuteReader
        While (reader.Read)
            ' Columns 0 and 1 hold the permit and deny flags; permit takes priority, as in the
            ' extended list.
            permit_st = CType(reader.Item(0), Boolean)
            deny_st = CType(reader.Item(1), Boolean)
            rvar = CType(reader.Item(0), Integer)
            proto = reader.Item(2)
            src_ip = reader.Item(3)
            src_wild = reader.Item(4)
            src_port = reader.Item(5)
            src_port_no = reader.Item(6)
            dst_ip = reader.Item(7)
            dst_wild = reader.Item(8)
            dst_port_nam = reader.Item(9)
            dst_port = reader.Item(10)
            If permit_st = True Then
                action = "permit"
            ElseIf deny_st = True Then
                action = "deny"
            End If
            If src_ip = "0.0.0.0" And src_wild = "255.255.255.255" And dst_ip = "0.0.0.0" And dst_wild = "255.255.255.255" Then
                namdacc_det = namdacc_det & vbCrLf & "Extended IP access list " & ref & vbCrLf & action & " " & proto & " any any"

            ElseIf src_wild = "0.0.0.0" Then
                namdacc_det = namdacc_det & vbCrLf & "Extended IP access list " & ref & vbCrLf & action & " " & proto & " host " & src_ip & " " & dst_ip & " " & dst_wild
            Else
                Dim src_str As String
                If src_ip = "0.0.0.0" And src_wild = "255.255.255.255" Then
                    src_str = "any"
                Else
                    src_str = src_ip & " " & src_wild
                End If
                If src_port <> "UA" Then
                    src_str = src_str & " " & src_port & " " & src_port_no
                End If
                namdacc_det = namdacc_det & vbCrLf & "Extended IP access list " & ref & vbCrLf & action & " " & proto & " " & src_str & " " & dst_ip & " " & dst_wild
            End If

        End While
        reader.Close()
        namdacc_det1 = namdacc_det
        Return namdacc_det1
    End Function
    ''' <summary>
    ''' Builds an ARP table with one line per interface of the device. The interface list comes from
    ''' the join of the device and IP tables, and each interface's address pair comes from the ARP
    ''' table.
    ''' </summary>
    Private Sub disp_routerarpdet()
        Dim rdevnamestr As String
        Dim rdevno As Integer
        Dim commd As OleDbCommand
        Dim readerd As OleDbDataReader
        Dim readip As OleDbDataReader
        Dim interface_fetched As String
        Dim ipaddr As String
        Dim mac_add As String
        rdevnamestr = ""
        ipaddr = ""
        mac_add = ""
        interface_fetched = ""

        rdevnamestr = "Protocol   Address           Age (min)  Hardware Addr     Type   Interface"
        ' The device number resolved here is used in the per-interface ARP lookup; the join that
        ' follows matches on the name again.
        commd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_no]  FROM " + rdevtble + " where [" + rdevtble + "].[dev_name] = ? ", con)
        commd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        readerd = commd.ExecuteReader()
        If readerd.HasRows Then
            readerd.Read()
            rdevno = readerd.Item(0)
        End If
        readerd.Close()
        commd = New OleDbCommand("SELECT [" + riptbl + "].[int_name],[" + riptbl + "].[ip],[" + riptbl + "].[mac_addr] FROM " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ?", con)
        commd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        readerd = commd.ExecuteReader()
        While readerd.Read
            ' The raw name is kept in interface_type for the ARP lookup, while the copy passed
            ' through functocheck_waninterfaces is used only for display.
            interface_type = readerd.Item(0)
            interface_fetched = interface_type
            interface_fetched = functocheck_waninterfaces(interface_fetched)
            commd = New OleDbCommand("select * from ARP where int_name = ? and ref = " & rdevno, con)
            commd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
            readip = commd.ExecuteReader()
            ' An interface with no ARP row is still listed, with "UA" in both the address and
            ' hardware columns. With several rows, only the first is used.
            If Not readip.HasRows Then
                ipaddr = "UA"
                mac_add = "UA"
            ElseIf readip.HasRows Then
                readip.Read()
                ipaddr = readip.Item(1)
                mac_add = readip.Item(2)
            End If
            readip.Close()

            rdevnamestr = rdevnamestr & vbCrLf & "Internet   " & ipaddr & Space(18 - Len(ipaddr)) & "120        " & mac_add & Space(18 - Len(mac_add)) & "ARPA   " & interface_fetched
        End While
        readerd.Close()
        buffer1 = rdevnamestr & vbCrLf
    End Sub
    ''' <summary>
    ''' Lists CDP neighbours: for each active interface of the device with protocol flag 'd', it
    ''' looks up the next-hop device. The row is printed only when that neighbour's facing interface
    ''' is marked up.
    ''' </summary>
    Private Sub disp_routercdpneighdet()
        Dim rdevnamestr As String
        Dim commd As OleDbCommand
        Dim readerd As OleDbDataReader
        Dim readeri As OleDbDataReader
        Dim readerref As OleDbDataReader
        Dim rdevno As Integer
        Dim nhopdevname As String
        Dim cdpholdtimestr As String
        Dim int_status As Boolean
        Dim devplatform As String
        Dim Interface_fetched As String
        Dim device_id_width As Integer
        Dim interface_id_width As Integer
        Dim ipaddr As String
        Dim device_width, interface_width As Integer
        rdevnamestr = ""

        rdevno = 0
        ipaddr = ""

        rdevnamestr = "Capability Codes: R - Router, T - Trans Bridge, B - Source Route Bridge " + vbCrLf + _
        "S -Switch, H - Host, i - IGMP, r - Repeater " + vbCrLf + _
        "Device ID      Local Intrfce         HoldTime   Capability   Platform    Port ID"

        Dim comm As String
        ' The selected columns arrive as 0 = local interface, 1 = neighbour device, 2 = neighbour
        ' interface, 3 = next-hop IP. Despite its name, ipaddr receives column 0, the local
        ' interface.
        comm = "SELECT int_name,next_hop_devname,next_hop_intname,next_hopip FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[nw_protocol] = 'd' and [" & riptbl & "].[int_status] = yes "
        commd = New OleDbCommand(comm, con)
        commd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        readerd = commd.ExecuteReader()
        While readerd.Read
            ipaddr = readerd.Item(0)
            ipaddr = functocheck_waninterfaces(ipaddr)
            interface_type = readerd.Item(2)
            Interface_fetched = interface_type
            Interface_fetched = functocheck_waninterfaces(Interface_fetched)
            nhopdevname = readerd.Item(1)


            ' Empty or "UA" neighbour names mean nothing is connected, so those interfaces produce
            ' no line.
            If ((nhopdevname <> "") And (nhopdevname <> "UA")) Then

                cdpholdtimestr = fetchcdpholdtime(nhopdevname)
                devplatform = fetchdevplatform(nhopdevname)
                ' Column 0 of the neighbour's device row is taken as its dev_no, which then keys
                ' the status lookup on the neighbour's own interface named by interface_type.
                commd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
                commd.Parameters.AddWithValue("@dev_name", nhopdevname)
                readeri = commd.ExecuteReader()
                ' Reset per row so that a neighbour missing from the device table is treated as
                ' down and not printed.
                int_status = False
                If readeri.Read() Then
                    rdevno = readeri.Item(0)
                    readeri.Close()
                    commd = New OleDbCommand("select int_status from " + riptbl + " where int_name=? and ref=" & rdevno, con)
                    commd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
                    readerref = commd.ExecuteReader()
                    ' Read's result is not checked here, so a neighbour device must have a
                    ' matching interface row before Item(0) is read.
                    readerref.Read()
                    int_status = readerref.Item(0)
                    readerref.Close()
                Else
                    readeri.Close()
                End If
                If Len(nhopdevname) >= Len("Device ID") Then
                    device_width = Len(nhopdevname) - Len("Device ID") + 2
                    device_id_width = 2
                Else
                    device_width = Len("Device ID") - Len(nhopdevname)
                    device_id_width = device_width + Len("Device ID") - Len(nhopdevname)
                End If
                If Len(interface_type) >= Len("Local Intrfce") Then
                    interface_width = Len(interface_type) - Len("Local Intrfce") + 2
                    interface_id_width = 2
                Else
                    interface_width = Len("Local Intrfce") - Len(interface_type)
                    interface_id_width = interface_width + Len("Local Intrfce") - Len(interface_type)
                End If
                If int_status Then
                    ' Columns are padded to fixed widths of 15, 22 and 11 characters, so longer
                    ' values make Space fail. Capability is always "R". The trailing line break
                    ' leaves a blank line after each neighbour.
                    rdevnamestr = rdevnamestr & vbCrLf & _
                    nhopdevname & Space(15 - Len(nhopdevname)) & ipaddr & Space(22 - Len(ipaddr)) & cdpholdtimestr & Space(11 - Len(cdpholdtimestr)) & "R             " & _
                    devplatform & Space(11 - Len(devplatform)) & Interface_fetched & vbCrLf

                End If
            End If

        End While
        readerd.Close()
        buffer1 = rdevnamestr & vbCrLf

    End Sub
    ''' <summary>
    ''' Returns the Dev_cat value of the named device from the Device table, shown as the platform
    ''' column; it returns "" when no device matches.
    ''' </summary>
    Private Function fetchdevplatform(ByVal devname As String) As String
        Dim comm As OleDbCommand
        Dim plat As String
        plat = ""
        comm = New OleDbCommand("select Dev_cat from Device where Device_Name = ?", con)
        comm.Parameters.AddWithValue("@Device_Name", If(devname, ""))
        Dim reader As OleDbDataReader = comm.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            plat = reader.Item(0)
        End If

        reader.Close()
        Dim retval = plat
        Return retval
    End Function
    ''' <summary>
    ''' Prints one CDP status block per interface of the device. Rows come from int_device joined to
    ''' int_det, and fields are read by position (3, 6, 7, 11, 13), so both tables' column layouts
    ''' fix these indexes.
    ''' </summary>
    Private Sub disp_routercdpinterfacedet()
        Dim commd As OleDbCommand
        Dim readerd As OleDbDataReader
        Dim interfacestring As String
        interfacestring = ""
        Dim cdpsend, cdpholdtimestr As String
        Dim int_status As String
        Dim interfacenamebeforefunc As String


        cdpholdtimestr = ""
        cdpsend = ""
        int_status = ""
        interfacenamebeforefunc = ""

        commd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? ", con)
        commd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        readerd = commd.ExecuteReader()
        While readerd.Read
            ' Both timer values depend only on the device, not the row, so each iteration gets the
            ' same result from the configuration table.
            cdpsend = fetchcdpsend()
            cdpholdtimestr = fetchcdpholdtime(deviceused)
            int_status = readerd.Item(13)
            ' When column 13 reads "disabled", the configured timers are replaced by 180 and 60.
            If int_status = "disabled" Then
                cdpholdtimestr = "180"
                cdpsend = "60"
            End If
            interfacenamebeforefunc = readerd.Item(3)
            interfacenamebeforefunc = functocheck_waninterfaces(interfacenamebeforefunc)
            interfacestring = interfacestring & vbCrLf & interfacenamebeforefunc & " is " & readerd.Item(6) & " , line protocol is " & readerd.Item(7) & " ,Encapsulation " & readerd.Item(11) & vbCrLf _
            & "Sending CDP packets every " & cdpsend & vbCrLf _
            & "Holdtime is " & cdpholdtimestr & " seconds"
        End While
        readerd.Close()
        buffer1 = interfacestring & vbCrLf
    End Sub
    ''' <summary>
    ''' Reads the cdp_send setting for deviceused. The variables table has one row per setting and
    ''' one column per device, so the value is the cell whose column name matches the device name,
    ''' ignoring case.
    ''' </summary>
    Private Function fetchcdpsend() As String
        Dim tmpdatarec As DataRow
        Dim tmpdatacol As DataColumn
        Dim tmpmsg As String
        Dim datatable1 As New DataTable
        Dim docommand As OleDbDataAdapter
        docommand = New OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = 'cdp_send' ", con)
        docommand.Fill(datatable1)
        For Each tmpdatarec In datatable1.Rows
            For Each tmpdatacol In datatable1.Columns
                If StrComp(tmpdatacol.ColumnName, deviceused, vbTextCompare) = 0 Then
                    tmpmsg = tmpdatarec(tmpdatacol)
                    Exit For
                End If

            Next tmpdatacol
            ' Only the first matching row is examined. With no row, or no column named after the
            ' device, tmpmsg is never assigned and the function returns Nothing.
            Exit For
        Next tmpdatarec
        Return tmpmsg
    End Function
    ''' <summary>
    ''' Same column-per-device lookup as fetchcdpsend, but for cdp_holdtime and for a device name
    ''' passed in. This lets the neighbour report query other devices.
    ''' </summary>
    Private Function fetchcdpholdtime(ByVal strtmpdevname As String) As String
        Dim tmpdatarec As DataRow
        Dim tmpdatacol As DataColumn
        Dim tmpmsg As String
        Dim datatable1 As New DataTable
        Dim docommand As OleDbDataAdapter
        docommand = New OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = 'cdp_holdtime' ", con)
        docommand.Fill(datatable1)
        For Each tmpdatarec In datatable1.Rows
            For Each tmpdatacol In datatable1.Columns
                If StrComp(tmpdatacol.ColumnName, strtmpdevname, vbTextCompare) = 0 Then
                    tmpmsg = tmpdatarec(tmpdatacol)
                    Exit For
                End If

            Next tmpdatacol
            Exit For
        Next tmpdatarec
        Return tmpmsg
    End Function
    ''' <summary>
    ''' Produces a fixed CDP traffic summary; no database access and no device lookup are involved,
    ''' so every device shows the same counters.
    ''' </summary>
    Private Sub disp_routercdptrafficdet()
        Dim cdptrafficstr As String
        cdptrafficstr = ""
        cdptrafficstr = "Total Packets output: 445, Input: 350" & vbCrLf & _
        "Hdr syntax: 0, Chksum error: 0, Encaps failed: 3" & vbCrLf & _
        "No memory: 0, Invalid packet: 0, Fragmented: 0" & vbCrLf & _
            "CDP version 1 advertisements output:352,input:146"
        buffer1 = cdptrafficstr & vbCrLf
    End Sub

End Module
