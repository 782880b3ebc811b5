' Builds the text that a simulated switch or router prints for switchport settings and for a brief
' IP interface table. Per-device settings come from a variables table where each row is one
' Config_Variable and each device has its own column, picked by matching the column name to
' deviceused case-insensitively. Each lookup fills a DataTable, reads only its first row, then
' clears the rows before the next lookup. fetch_switchportdet returns CRLF-joined switchport
' commands, while both display routines write their table into buffer1. fnd_dhcp_add supplies
' DHCP-learned addresses to the router display, and all methods share the open connection con and
' module-level state such as deviceused and rvblestble.
Imports System.Data.OleDb
Partial Module modcon


    ''' <summary>
    ''' Returns the current device's default_gateway value, or "" when there is no such row or no
    ''' column matches deviceused.
    ''' </summary>
    Private Function fetch_defgatewaydet() As String
        Dim dbadp As OleDbDataAdapter
        Dim dtable As New DataTable
        Dim defaultgatewaydet As String = ""
        dbadp = New OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = 'default_gateway' ", con)
        dbadp.Fill(dtable)
        For Each rowa As DataRow In dtable.Rows
            For Each cola As DataColumn In dtable.Columns
                ' vbTextCompare makes the column match case-insensitive, so a column "Switch1"
                ' matches deviceused "switch1".
                If StrComp(cola.ColumnName, deviceused, vbTextCompare) = 0 Then
                    defaultgatewaydet = rowa(cola)
                    Exit For
                End If
            Next
            ' Leaves after the first row whether or not a column matched, so only the first
            ' default_gateway row is used.
            Exit For
        Next
        dtable.Rows.Clear()
        Return defaultgatewaydet
    End Function

    ''' <summary>
    ''' Builds the configuration lines for port FastEthernet0/N by reading seven variables in a
    ''' fixed order (vlan, trunk_admode, security, sec_max, sec_violat_mode, speed, dtype), then the
    ''' port_security table. A line is added only when the value differs from its default. Lines are
    ''' joined with vbCrLf with no trailing newline, so the result is "" when everything is at its
    ''' default.
    ''' </summary>
    Private Function fetch_switchportdet(ByVal intportnum As Integer) As String
        Dim staticstr As String = ""
        Dim var_search As String = ""
        Dim retval As String = ""
        Dim intportnum1 As Integer
        Dim intportnum2 As Integer
        Dim dtable As New DataTable
        Dim dbadp As OleDbDataAdapter
        Dim dbcmd As OleDbCommand
        Dim dbreader As OleDbDataReader
        Dim portxx As Integer = 0
        ' Key into port_security, e.g. intportnum 5 gives "0/5".
        Dim port As String = "0/" + CStr(intportnum)
        Dim mac_address_port_sec As String = ""
        Dim mac_sticky_address_port_sec As String = ""
        Dim deviceid As Integer
        Dim vablename As String = "FastEthernet0/" + CStr(intportnum) + "_vlan"
        ' Device id used as the ref column when querying port_security below.
        deviceid = functoret_finddeviceid()
        dbadp = New OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = ? ", con)
        dbadp.SelectCommand.Parameters.AddWithValue("?", vablename)
        dbadp.Fill(dtable)
        For Each rowa As DataRow In dtable.Rows
            For Each cola As DataColumn In dtable.Columns
                If StrComp(cola.ColumnName, deviceused, vbTextCompare) = 0 Then
                    retval = rowa(cola)
                    Exit For
                End If
            Next
            Exit For
        Next
        ' VLAN 1 is the default and adds no line; a stored "10" gives "switchport access vlan 10".
        ' The value must convert to an integer or CInt raises an error.
        intportnum1 = CInt(retval)
        If intportnum1 <> 1 Then
            staticstr = "switchport access vlan " + CStr(intportnum1)
        End If
        ' Fill appends to dtable, and the loops read only the first row, so without this clear
        ' every later lookup would keep reading the vlan row.
        dtable.Rows.Clear()
        ' retval is not reset between lookups, so when a variable has no row the previous lookup's
        ' value is tested instead.
        vablename = "FastEthernet0/" + CStr(intportnum) + "_trunk_admode"
        dbadp = New OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = ? ", con)
        dbadp.SelectCommand.Parameters.AddWithValue("?", vablename)
        dbadp.Fill(dtable)
        For Each rowa As DataRow In dtable.Rows
            For Each cola As DataColumn In dtable.Columns
                If StrComp(cola.ColumnName, deviceused, vbTextCompare) = 0 Then
                    retval = rowa(cola)
                    Exit For
                End If
            Next
            Exit For
        Next
        ' Only "access" or "trunk" produce a mode line; any other stored value adds nothing.
        If retval = "access" Then
            If staticstr <> "" Then
                staticstr = staticstr + vbCrLf + "switchport mode access"
            Else
                staticstr = "switchport mode access"
            End If
        ElseIf retval = "trunk" Then
            If staticstr <> "" Then
                staticstr = staticstr + vbCrLf + "switchport mode trunk"
            Else
                staticstr = "switchport mode trunk"
            End If
        End If
        dtable.Rows.Clear()
        vablename = "FastEthernet0/" + CStr(intportnum) + "_security"
        dbadp = New OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = ? ", con)
        dbadp.SelectCommand.Parameters.AddWithValue("?", vablename)
        dbadp.Fill(dtable)
        For Each rowa As DataRow In dtable.Rows
            For Each cola As DataColumn In dtable.Columns
                If StrComp(cola.ColumnName, deviceused, vbTextCompare) = 0 Then
                    retval = rowa(cola)
                    Exit For
                End If
            Next
            Exit For
        Next
        ' Only the exact value "enable" turns on the port-security line.
        If retval = "enable" Then
            If staticstr = "" Then
                staticstr = "switchport port-security"
            Else
                staticstr = staticstr + vbCrLf + "switchport port-security"
            End If
        End If
        dtable.Rows.Clear()
        vablename = "FastEthernet0/" + CStr(intportnum) + "_sec_max"
        dbadp = New OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = ? ", con)
        dbadp.SelectCommand.Parameters.AddWithValue("?", vablename)
        dbadp.Fill(dtable)
        For Each rowa As DataRow In dtable.Rows
            For Each cola As DataColumn In dtable.Columns
                If StrComp(cola.ColumnName, deviceused, vbTextCompare) = 0 Then
                    retval = rowa(cola)
                    Exit For
                End If
            Next
            Exit For
        Next
        ' A maximum of 1 is the default and is omitted; "3" gives "switchport port-security
        ' maximum 3". CInt needs a numeric value here too.
        intportnum2 = CInt(retval)
        If intportnum2 <> 1 Then
            ' If(staticstr <> "", vbCrLf, "") inserts a separator only after existing text, the
            ' same rule as the If/Else blocks above.
            staticstr = staticstr + If(staticstr <> "", vbCrLf, "") + "switchport port-security maximum " + CStr(intportnum2)
        End If
        dtable.Rows.Clear()
        vablename = "FastEthernet0/" + CStr(intportnum) + "_sec_violat_mode"
        dbadp = New OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = ? ", con)
        dbadp.SelectCommand.Parameters.AddWithValue("?", vablename)
        dbadp.Fill(dtable)
        For Each rowa As DataRow In dtable.Rows
            For Each cola As DataColumn In dtable.Columns
                If StrComp(cola.ColumnName, deviceused, vbTextCompare) = 0 Then
                    retval = rowa(cola)
                    Exit For
                End If
            Next
            Exit For
        Next
        ' Shutdown is the default violation mode; any other value is appended verbatim, e.g.
        ' "restrict" gives "switchport port-security violation restrict".
        If retval <> "shutdown" Then
            staticstr = staticstr + If(staticstr <> "", vbCrLf, "") + "switchport port-security violation " + retval
        End If
        dtable.Rows.Clear()
        vablename = "FastEthernet0/" + CStr(intportnum) + "_speed"
        dbadp = New OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = ? ", con)
        dbadp.SelectCommand.Parameters.AddWithValue("?", vablename)
        dbadp.Fill(dtable)
        For Each rowa As DataRow In dtable.Rows
            For Each cola As DataColumn In dtable.Columns
                If StrComp(cola.ColumnName, deviceused, vbTextCompare) = 0 Then
                    retval = rowa(cola)
                    Exit For
                End If
            Next
            Exit For
        Next
        ' Speed "auto" is omitted; "100" gives "speed 100".
        If retval <> "auto" Then
            If staticstr <> "" Then
                staticstr = staticstr + vbCrLf + "speed " + retval
            Else
                staticstr = "speed " + retval
            End If
        End If
        dtable.Rows.Clear()
        vablename = "FastEthernet0/" + CStr(intportnum) + "_dtype"
        dbadp = New OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = ? ", con)
        dbadp.SelectCommand.Parameters.AddWithValue("?", vablename)
        dbadp.Fill(dtable)
        For Each rowa As DataRow In dtable.Rows
            For Each cola As DataColumn In dtable.Columns
                If StrComp(cola.ColumnName, deviceused, vbTextCompare) = 0 Then
                    retval = rowa(cola)
                    Exit For
                End If
            Next
            Exit For
        Next
        ' The _dtype variable holds duplex; "full" gives "duplex full", and "auto" is omitted.
        If retval <> "auto" Then
            If staticstr <> "" Then
                staticstr = staticstr + vbCrLf + "duplex " + retval
            Else
                staticstr = "duplex " + retval
            End If
        End If

        ' Only the first row for this device and port is read. Column 1 is taken as the static MAC
        ' and column 5 as the sticky MAC by position, so the column order of port_security
        ' matters.
        dbcmd = New OleDbCommand("select * from port_security where ref=? and port=?", con)
        dbcmd.Parameters.AddWithValue("?", deviceid)
        dbcmd.Parameters.AddWithValue("?", port)
        dbreader = dbcmd.ExecuteReader()
        If dbreader.HasRows = True Then
            dbreader.Read()
            mac_address_port_sec = dbreader.Item(1)
            mac_sticky_address_port_sec = dbreader.Item(5)
        End If
        dbreader.Close()
        ' "UA" and "" both mean no address is set, so no mac-address line is added.
        If mac_address_port_sec <> "UA" And mac_address_port_sec <> "" Then
            staticstr = staticstr + If(staticstr <> "", vbCrLf, "") + "switchport port-security mac-address " + mac_address_port_sec
        End If
        If mac_sticky_address_port_sec <> "UA" And mac_sticky_address_port_sec <> "" Then
            staticstr = staticstr + If(staticstr <> "", vbCrLf, "") + "switchport port-security mac-address sticky " + mac_sticky_address_port_sec
        End If
        Return staticstr
    End Function

    ''' <summary>
    ''' Builds one table line per row of int_device joined to int_det for the current device and
    ''' stores the result, with a trailing CRLF, in buffer1. Columns are read by position: 3
    ''' interface name, 4 IP address, 7 status and 8 protocol. OK? and Method are always printed as
    ''' YES and Manual.
    ''' </summary>
    Private Sub disp_routerip_interfacedet()
        Dim interface_det1 As String = ""
        Dim interface_det2 As String = ""
        Dim dbcmd As OleDbCommand
        Dim dbreader As OleDbDataReader
        Dim ip_addr1 As String
        Dim ip_addr2 As String
        Dim status As String
        Dim int_type1 As String = ""
        interface_det1 = "Interface                   IP-Address     OK?   Method     Status    Protocol"
        dbcmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? ", con)
        dbcmd.Parameters.AddWithValue("?", deviceused)
        dbreader = dbcmd.ExecuteReader()
        While dbreader.Read()
            ' interface_type is module-level, so after the loop it holds the last row's interface
            ' name.
            interface_type = dbreader.Item(3)
            int_type1 = interface_type
            ' Only the displayed name goes through functocheck_waninterfaces; the raw name in
            ' interface_type is still what fnd_dhcp_add looks up.
            int_type1 = functocheck_waninterfaces(int_type1)
            ip_addr1 = dbreader.Item(4)
            ip_addr2 = dbreader.Item(7)
            status = dbreader.Item(8)
            ' The UCase/InStr test is case-insensitive, so any name containing "ethernet"
            ' qualifies. An unassigned ("UA") address is then replaced by its DHCP lease, or stays
            ' "UA" if none exists.
            If InStr(UCase(interface_type), "ETHERNET") > 0 Then
                If ip_addr1 = "UA" Then
                    ip_addr1 = fnd_dhcp_add(interface_type, deviceused)
                End If
            End If
            ' Space pads the name to 28 characters, the IP to 15 and the status to 10;
            ' "FastEthernet0/0" (15 characters) gets 13 spaces. Values longer than their width
            ' give Space a negative count, which raises an error.
            interface_det2 = interface_det1 + vbCrLf + int_type1 + Space(28 - Len(int_type1)) + ip_addr1 + Space(15 - Len(ip_addr1)) + "YES   Manual     " + ip_addr2 + Space(10 - Len(ip_addr2)) + status
            interface_det1 = interface_det2
        End While
        dbreader.Close()
        buffer1 = interface_det1 + vbCrLf
    End Sub

    ''' <summary>
    ''' Builds the switch table in buffer1: a vlan 1 line from the FastEthernet1_* variables, then
    ''' ports 1 to 12. Ports are named GigabitEthernet0/N only when the platform is exactly
    ''' "2970G-24T", otherwise FastEthernet0/N. Status and protocol always come from the
    ''' FastEthernet0/N_line and _prot variables.
    ''' </summary>
    Private Sub display_switchipintdet()
        Dim interface_det1 As String
        Dim t1dtable As DataTable
        Dim dbadp As OleDbDataAdapter
        Dim platform As String
        Dim ip_addr As String = ""
        Dim line_det As String = ""
        Dim prot_det As String = ""
        Dim intxx As String
        Dim intcc As Integer
        t1dtable = New DataTable
        ' Indexed 1 to 12 by port number, so slots 0 and 13 to 15 stay unused.
        Dim linedet(15) As String
        platform = fetchdevplatform(deviceused)
        intxx = "Interface             IP-Address            OK?     Method      Status    Protocol"
        interface_det1 = intxx
        dbadp = New OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        dbadp.Fill(t1dtable)
        For Each rowa As DataRow In t1dtable.Rows
            For Each cola As DataColumn In t1dtable.Columns
                If StrComp(cola.ColumnName, deviceused, vbTextCompare) = 0 Then
                    ip_addr = rowa(cola)
                    Exit For
                End If
            Next
            Exit For
        Next

        t1dtable.Rows.Clear()
        dbadp = New OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable= 'FastEthernet1_line' ", con)
        dbadp.Fill(t1dtable)
        For Each rowa As DataRow In t1dtable.Rows
            For Each cola As DataColumn In t1dtable.Columns
                If StrComp(cola.ColumnName, deviceused, vbTextCompare) = 0 Then
                    line_det = rowa(cola)
                    Exit For
                End If
            Next
            Exit For
        Next
        t1dtable.Rows.Clear()
        dbadp = New OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable= 'FastEthernet1_prot' ", con)
        dbadp.Fill(t1dtable)
        For Each rowa As DataRow In t1dtable.Rows
            For Each cola As DataColumn In t1dtable.Columns
                If StrComp(cola.ColumnName, deviceused, vbTextCompare) = 0 Then
                    prot_det = rowa(cola)
                    Exit For
                End If
            Next
            Exit For
        Next
        t1dtable.Rows.Clear()
        ' The vlan 1 IP is padded to 22 characters and the line status to 11, matching the
        ' header's column starts.
        intxx = "vlan 1                " + ip_addr + Space(22 - Len(ip_addr)) + "YES     Manual       " + line_det + Space(11 - Len(line_det)) + prot_det
        interface_det1 = interface_det1 + vbCrLf + intxx

        intcc = 1
        ' First pass collects each port's line status. The table is cleared after every fill so
        ' the next port's first row is its own. A port with no row leaves its slot Nothing, which
        ' Len counts as 0 and concatenation treats as empty.
        Do While intcc <= 12
            ' int_port is module-level and keeps the last variable name built here.
            int_port = "FastEthernet0/" + CStr(intcc) + "_line"
            dbadp = New OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = ? ", con)
            dbadp.SelectCommand.Parameters.AddWithValue("?", int_port)
            dbadp.Fill(t1dtable)
            For Each rowa As DataRow In t1dtable.Rows
                For Each cola As DataColumn In t1dtable.Columns
                    If StrComp(cola.ColumnName, deviceused, vbTextCompare) = 0 Then
                        linedet(intcc) = rowa(cola)
                        Exit For
                    End If
                Next
                Exit For
            Next
            t1dtable.Rows.Clear()
            intcc = intcc + 1
        Loop
        ' Second pass fills protocol states the same way, indexed by port number.
        Dim protoco_det(15) As String
        t1dtable.Rows.Clear()
        intcc = 1
        Do While intcc <= 12
            int_port = "FastEthernet0/" + CStr(intcc) + "_prot"
            dbadp = New OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = ? ", con)
            dbadp.SelectCommand.Parameters.AddWithValue("?", int_port)
            dbadp.Fill(t1dtable)
            For Each rowa As DataRow In t1dtable.Rows
                For Each cola As DataColumn In t1dtable.Columns
                    If StrComp(cola.ColumnName, deviceused, vbTextCompare) = 0 Then
                        protoco_det(intcc) = rowa(cola)
                        Exit For
                    End If
                Next
                Exit For
            Next
            t1dtable.Rows.Clear()
            intcc = intcc + 1
        Loop
        If platform = "2970G-24T" Then
            intcc = 1
            Do While intcc <= 9
                ' Padding is computed from the two-digit name "GigabitEthernet0/12" (19
                ' characters, so 3 spaces). Single-digit ports add one extra space, so
                ' "GigabitEthernet0/5" also reaches 22 characters. The IP column is "Unassigned"
                ' plus 12 spaces, also 22.
                intxx = "GigabitEthernet0/" + CStr(intcc) + " " + Space(22 - Len("GigabitEthernet0/12")) + "Unassigned" + Space(12) + "YES     Manual       " + linedet(intcc) + Space(11 - Len(linedet(intcc))) + protoco_det(intcc)
                interface_det1 = interface_det1 + vbCrLf + intxx
                intcc = intcc + 1
            Loop
            intcc = 10
            Do While intcc <= 12
                ' Two-digit ports need no extra space: 19 characters plus 3 spaces give 22.
                intxx = "GigabitEthernet0/" + CStr(intcc) + Space(22 - Len("GigabitEthernet0/12")) + "Unassigned" + Space(12) + "YES     Manual       " + linedet(intcc) + Space(11 - Len(linedet(intcc))) + protoco_det(intcc)
                interface_det1 = interface_det1 + vbCrLf + intxx
                intcc = intcc + 1
            Loop
        Else
            intcc = 1
            Do While intcc <= 9
                ' Same layout using "FastEthernet0/12" (16 characters, so 6 spaces).
                ' "FastEthernet0/5" plus one space plus 6 spaces reaches 22.
                intxx = "FastEthernet0/" + CStr(intcc) + " " + Space(22 - Len("FastEthernet0/12")) + "Unassigned" + Space(12) + "YES     Manual       " + linedet(intcc) + Space(11 - Len(linedet(intcc))) + protoco_det(intcc)
                interface_det1 = interface_det1 + vbCrLf + intxx
                intcc = intcc + 1
            Loop
            intcc = 10
            Do While intcc <= 12
                intxx = "FastEthernet0/" + CStr(intcc) + Space(22 - Len("FastEthernet0/12")) + "Unassigned" + Space(12) + "YES     Manual       " + linedet(intcc) + Space(11 - Len(linedet(intcc))) + protoco_det(intcc)
                interface_det1 = interface_det1 + vbCrLf + intxx
                intcc = intcc + 1
            Loop
        End If
        buffer1 = interface_det1 + vbCrLf
    End Sub
    ''' <summary>
    ''' Two-step lookup: finds the device row in rdevtble by name and takes column 0 as its ref,
    ''' then reads ip_add from dhcp_info_tbl for that ref and interface name. Returns the first
    ''' match, or "UA" when there is none. If the device is not found, retrefv stays 0 and the
    ''' second query runs with ref 0.
    ''' </summary>
    Function fnd_dhcp_add(ByVal inttype As String, ByVal devname As String) As String
        Dim dbcmd As OleDbCommand
        Dim dbreader As OleDbDataReader
        Dim ret_addr As String
        Dim retrefv As Integer
        dbcmd = New OleDbCommand("SELECT * from " + rdevtble + " where dev_name = ? ", con)
        dbcmd.Parameters.AddWithValue("?", devname)
        dbreader = dbcmd.ExecuteReader()
        If dbreader.HasRows = True Then
            dbreader.Read()
            retrefv = dbreader.Item(0)
        End If
        dbreader.Close()
        dbcmd = New OleDbCommand("select ip_add from dhcp_info_tbl where ref=? and int_name =?", con)
        dbcmd.Parameters.AddWithValue("?", retrefv)
        dbcmd.Parameters.AddWithValue("?", inttype)
        dbreader = dbcmd.ExecuteReader()
        If dbreader.HasRows = True Then
            dbreader.Read()
            ret_addr = dbreader.Item(0)
        Else
            ret_addr = "UA"
        End If
        dbreader.Close()
        Return ret_addr
    End Function
End Module
