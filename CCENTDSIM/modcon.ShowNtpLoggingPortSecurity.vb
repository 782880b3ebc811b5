' Builds text outputs for one simulated device, the one named by the shared variable deviceused,
' covering NTP, IPv6 static routes, syslog, switch port security, CEF, TACACS, privilege level and
' MPLS forwarding. Each display routine first turns deviceused into a device number, then reads
' OleDb tables over the shared connection con and writes its finished text, ending in vbCrLf, to
' the shared buffer1. The private fetch functions each return one value from the first matching
' row and give an empty string or 0 when no row matches. Columns are lined up with Space(n -
' Len(value)), so a value longer than its field makes Space throw. The CEF and MPLS routines reset
' the shared array stripaddarr, and then they and fetch_negipnetworkaddrdet1 append to it.
Imports AxAcroPDFLib
Imports System.Data.OleDb
Imports System.Threading

Partial Module modcon
   
    ''' <summary>
    ''' Lists the device's NTP servers as an NTP-associations-style table and puts it in buffer1.
    ''' Each server is listed only if it is non-empty, not "UA" and route_ping succeeds for it. Only
    ''' the address, reference IP and stratum columns hold data; the timing columns are fixed
    ''' dashes.
    ''' </summary>
    Private Sub procto_disp_ntpdet()
        Dim str_n As String
        Dim cmd As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim intrefdevno As Integer
        Dim intntpdevid As Integer
        Dim intntpstratum As Integer
        Dim strtempip As String
        Dim disp_header As String
        Dim disp_ntpentry As String
        Dim idx As Integer
        Dim intaddrwidth As Integer

        Dim strntp_devip As String

        disp_ntpentry = ""
        disp_header = ""

        intrefdevno = functoret_devnumfrom_routdevtable(deviceused)

        ' Column starts: address at 0, ref clock at 20, st at 38. The row layout below matches
        ' these widths.
        disp_header = "address" & Space(13) & "ref clock" & Space(9) & "st   when  poll  reach  delay  offset  disp" & vbCrLf

        ' Column 0 of each tbl_ntp row for this device holds the server address. That address is
        ' used to find the server's device id, its stratum and the local reference IP.
        cmd = New OleDbCommand("select * from tbl_ntp where ref=" & intrefdevno, con)
        datareader = cmd.ExecuteReader

        While datareader.Read
            str_n = datareader.Item(0)
            intntpdevid = fetch_devid_forntpipaddress(str_n)
            intntpstratum = fetch_stratum_forntpmaster(intntpdevid)
            ' fetch_stratum_forntpmaster returns 0 when it finds no row, so an unknown stratum is
            ' shown as 7.
            If intntpstratum = 0 Then intntpstratum = 7

            strntp_devip = fetch_deviceipaddress_forntp(intrefdevno, str_n)

            start_dev = deviceused 'initialise global variables
            src_dev = deviceused

            intaddrwidth = Len(str_n) + 2
            If str_n <> "" And str_n <> "UA" Then
                ping_success = route_ping(str_n)
                If ping_success = True Then

                    disp_ntpentry = disp_ntpentry & "*~" & str_n & Space(20 - intaddrwidth) & _
                        strntp_devip & Space(18 - (Len(strntp_devip))) & intntpstratum & Space(5 - Len(CStr(intntpstratum))) & _
                        "-     -     -      -      -       -" & vbCrLf
                End If
            End If
        End While

        datareader.Close()
        ' The legend line is added only when at least one server was listed. With no servers,
        ' buffer1 holds only the header and a newline.
        buffer1 = disp_header & disp_ntpentry & If(disp_ntpentry <> "", "* master (synced)   # master (unsynced)", "") & vbCrLf
    End Sub
    ''' <summary>
    ''' Returns column 1 of the first tbl_ntp row whose ref equals intdevid, or 0 when there is
    ''' none. The caller passes a device id found from a server address, not the local device
    ''' number.
    ''' </summary>
    Private Function fetch_stratum_forntpmaster(ByVal intdevid As Integer) As Integer
        Dim cmd As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim temp_stratum As Integer

        cmd = New OleDbCommand("select * from tbl_ntp where ref=" & intdevid, con)
        datareader = cmd.ExecuteReader
        If datareader.HasRows = True Then
            datareader.Read()
            temp_stratum = datareader.Item(1)
        End If

        datareader.Close()
        fetch_stratum_forntpmaster = temp_stratum
    End Function
    ''' <summary>
    ''' Looks up the riptbl row whose ip equals the given address and returns its column 11 as the
    ''' device id, or 0 if no row matches. A Nothing address is bound as an empty string through the
    ''' positional "?" parameter.
    ''' </summary>
    Private Function fetch_devid_forntpipaddress(ByVal strservipadd As String) As Integer
        Dim intdevid As Integer = 0
        Dim cmd As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim strserv_ip As String

        Dim strSQL As String
        strserv_ip = strservipadd

        strSQL = "select * from " & riptbl & " where ip=?"
        cmd = New OleDbCommand(strSQL, con)
        cmd.Parameters.AddWithValue("@ip", If(strserv_ip, ""))
        datareader = cmd.ExecuteReader
        If datareader.HasRows Then
            datareader.Read()
            intdevid = datareader.Item(11)
        End If
        datareader.Close()
        fetch_devid_forntpipaddress = intdevid
    End Function
    ''' <summary>
    ''' Returns column 3 of the first riptbl row that has this device number and this next-hop IP,
    ''' or "" when none matches. procto_disp_ntpdet shows it as the reference address.
    ''' </summary>
    Private Function fetch_deviceipaddress_forntp(ByVal intdevid As Integer, ByVal strnxthopip As String) As String
        Dim strdevipaddres As String = ""
        Dim cmd As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim strssql As String

        strssql = "select * from " & riptbl & " where ref=" & intdevid & " and next_hopip=?"

        cmd = New OleDbCommand(strssql, con)
        cmd.Parameters.AddWithValue("@next_hopip", If(strnxthopip, ""))

        datareader = cmd.ExecuteReader

        If datareader.HasRows = True Then
            datareader.Read()
            strdevipaddres = datareader.Item(3)
           
        End If
        datareader.Close()
        fetch_deviceipaddress_forntp = strdevipaddres
    End Function
    ''' <summary>
    ''' Builds IPv6 static-route lines from ipv6_static_route for the current device. Column 5 is
    ''' the prefix, column 1 the interface name, column 3 the via address and column 6 the via
    ''' device.
    ''' </summary>
    Private Sub procto_disp_ipv6staticroute()
        Dim strStatic_prefix As String
        Dim strssql As String
        Dim cmd As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim loopintrefdev As Integer
        Dim strint_name As String
        Dim stvia_ip As String
        Dim strvia_dev As String

        Dim disp_header As String
        disp_header = ""

        loopintrefdev = functoret_devnumfrom_routdevtable(deviceused)

        strssql = "select * from ipv6_static_route where refdev=" & loopintrefdev
        cmd = New OleDbCommand(strssql, con)

        datareader = cmd.ExecuteReader

        While datareader.Read
            strStatic_prefix = datareader.Item(5)
            strint_name = datareader.Item(1)
            stvia_ip = datareader.Item(3)
            strvia_dev = datareader.Item(6)

            ' A usable via-device value takes precedence. The via address is used only when the
            ' device column is empty or "UA", and a row with neither is left out.
            If strvia_dev <> "" And strvia_dev <> "UA" Then
                disp_header = disp_header & "S " & strStatic_prefix & " [1/0]" & vbCrLf & "via " & strvia_dev & vbCrLf
            ElseIf stvia_ip <> "" And stvia_ip <> "UA" Then
                ' The via address is passed through functocheck_waninterfaces before it is shown
                ' as directly connected.
                stvia_ip = functocheck_waninterfaces(stvia_ip)
                disp_header = disp_header & "S " & strStatic_prefix & " [1/0]" & vbCrLf & "via " & stvia_ip & ", directly connected" & vbCrLf
            End If
        End While

        datareader.Close()
        buffer1 = disp_header & vbCrLf
    End Sub
    ''' <summary>
    ''' Fills buffer1 with a logging summary taken from the first syslog_info row for the device.
    ''' When no row exists, buffer1 is just a newline.
    ''' </summary>
    Private Sub proctodisp_syslogmessage()
        Dim syslogenabll As Boolean
        Dim timestampenabl As Boolean
        Dim strtimestampdispay As String
        Dim cmd As OleDbCommand
        Dim loopintrefdev As Integer
        Dim datareader As OleDbDataReader
        Dim loger_server As String
        Dim logger_fac As String
        Dim logger_severe As String
        Dim server_state As String
        Dim synlog_disptempbuf As String
        Dim strserverdisplay As String

        synlog_disptempbuf = ""

        loopintrefdev = functoret_devnumfrom_routdevtable(deviceused)

        cmd = New OleDbCommand("select * from syslog_info where ref=" & loopintrefdev, con)
        datareader = cmd.ExecuteReader
        If datareader.HasRows Then
            datareader.Read()
            ' Column order in syslog_info: 0 enable flag, 1 server, 2 severity, 3 facility, 4
            ' timestamp flag. Columns 0 and 4 are converted to Boolean.
            syslogenabll = datareader.Item(0)
            loger_server = datareader.Item(1)
            timestampenabl = datareader.Item(4)
            logger_severe = datareader.Item(2)
            logger_fac = datareader.Item(3)

            If syslogenabll = True Then
                strserverdisplay = "enabled"
            Else
                strserverdisplay = "disabled"
            End If

            If timestampenabl = True Then
                strtimestampdispay = "enabled"
            Else
                strtimestampdispay = "disabled"
            End If

            ' "UA" marks an unset value, so the severity and facility fall back to
            ' informational(6) and local7. An unset server is shown as disabled.
            If logger_severe = "UA" Then logger_severe = "informational(6)"
            If logger_fac = "UA" Then logger_fac = "local7"

            If loger_server = "UA" Then
                server_state = "disabled"
            Else
                server_state = "enabled {" & loger_server & "}"
            End If

            ' Buffer size, history size and the console and session states are fixed text. Only
            ' the timestamp, server, facility and severity come from the table.
            synlog_disptempbuf = "Logging buffer size     : 500" & vbCrLf & "timestamp option        : " & strtimestampdispay _
                  & vbCrLf & "Logging history size    : 1" & vbCrLf & "Logging console         : enabled" & vbCrLf & _
                  "Logging server          : " & server_state & vbCrLf & _
                  "Server facility         : " & logger_fac & vbCrLf & "Server severity         : " & logger_severe & vbCrLf & _
                  "Current Logging Session : enabled"
        End If
        datareader.Close()
      
        buffer1 = synlog_disptempbuf & vbCrLf
    End Sub
    ''' <summary>
    ''' Wraps the per-port rows from fetch_portsecuritydet in a fixed header and footer. The address
    ''' totals in the footer are constants.
    ''' </summary>
    Private Sub disp_switchportsecurity()
        Dim strportsecidet As String
        Dim strportsecurity_tot As String
        strportsecidet = fetch_portsecuritydet()
        strportsecurity_tot = "Secure Port   MaxSecureAddr  CurrentAddr  SecurityViolation  Security Action  " & vbCrLf & Space(17) & _
            "(Count)" & Space(7) & "(Count)" & Space(11) & "(Count)" & _
            vbCrLf & "-------------------------------------------------------------------------------" & vbCrLf & strportsecidet & vbCrLf & _
            "-------------------------------------------------------------------------------" & vbCrLf & _
            "Total Addresses in System (excluding one mac per port)     : 0" & vbCrLf & "Max Addresses limit in System (excluding one mac per port) : 1024"

        buffer1 = strportsecurity_tot & vbCrLf
    End Sub
    ''' <summary>
    ''' Walks FastEthernet0/1 through 0/12. For each port it reads the "&lt;port&gt;_security" row
    ''' of the rvblestble table, which has one column per device, and takes the value in the column
    ''' named like deviceused. Each port whose value is "enable" gets one row built from the
    ''' violation-mode, max-address and current-address lookups.
    ''' </summary>
    Private Function fetch_portsecuritydet() As String
        Dim rvtable As DataTable
        Dim rvadapter As OleDbDataAdapter
        rvtable = New DataTable()
        Dim strtempbuf As String
        Dim col As DataColumn
        Dim row As DataRow
        Dim fastenthname As String
        Dim port_state As String
        Dim port_max As String
        Dim port_curr As String
        Dim port_violation As String
        Dim intllop As Integer
        Dim strssql As String
        Dim strtotvbstore As String


        strtotvbstore = ""

        intllop = 1
        While intllop <= 12
            fastenthname = "FastEthernet0/" & intllop & "_security"

            strssql = "select * from " & rvblestble & " where Config_Variable = '" & fastenthname _
                             & "' "
            rvadapter = New OleDbDataAdapter(strssql, con)
            ' Fill appends to rvtable, and rvtable is reused for every port. The Clear at the end
            ' of the loop keeps each pass to its own port's rows.
            rvadapter.Fill(rvtable)

            For Each row In rvtable.Rows
                For Each col In rvtable.Columns
                    ' Column names are compared with deviceused ignoring case. Only the first
                    ' returned row is checked, because the outer loop leaves after one row.
                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then

                        port_state = row(col)

                        If port_state = "enable" Then

                            port_violation = fetch_switch_violationmode(intllop)
                            port_max = fetch_switch_maxmacaddr(intllop)
                            port_curr = fetch_current_macaddr(intllop)

                            ' For port 3 with max "1" and current "0", the row reads 6 spaces,
                            ' "Fa0/3", 7 spaces, "1", 14 spaces, "0", 13 spaces, "0", 18 spaces,
                            ' then the violation mode. The violation count is always "0".
                            strtotvbstore = strtotvbstore & Space(6) & "Fa0/" & intllop & Space(8 - Len(CStr(intllop))) & port_max & Space(15 - Len(port_max)) & port_curr & _
                                Space(14 - Len(port_curr)) & "0" & Space(19 - Len("0")) & port_violation & vbCrLf
                        End If

                        Exit For
                    End If
                Next
                Exit For
            Next


            ' Without this, the next port's Fill would add rows below the previous ones, and the
            ' first row read would still belong to the earlier port.
            rvtable.Rows.Clear()
            intllop = intllop + 1
        End While
        fetch_portsecuritydet = strtotvbstore
    End Function
    ''' <summary>
    ''' Returns "1" when the port_security row for this device and port "0/&lt;inti&gt;" has a value
    ''' in column 1 other than "UA" or empty, else "0". The device number comes from
    ''' functoret_finddeviceid, not from the routing-device lookup used elsewhere in this module.
    ''' </summary>
    Private Function fetch_current_macaddr(ByVal inti As Integer) As String
        Dim cmd As OleDbCommand
        Dim intrefdevid As Integer
        Dim ifetherdispnamr As String
        Dim strtempbuf As String
        Dim strreturnval As String
        Dim datareader As OleDbDataReader


        strtempbuf = ""

        ifetherdispnamr = "0/" & inti
        intrefdevid = functoret_finddeviceid()


        cmd = New OleDbCommand("select * from port_security where ref=" & intrefdevid & " and port='" & ifetherdispnamr & "'", con)

        datareader = cmd.ExecuteReader

        If datareader.HasRows Then
            datareader.Read()
            strtempbuf = datareader.Item(1)
        End If
        datareader.Close()

        If strtempbuf <> "UA" And strtempbuf <> "" Then
            strtempbuf = "1"
        Else
            strtempbuf = "0"
        End If
        strreturnval = strtempbuf

        fetch_current_macaddr = strreturnval
    End Function
    ''' <summary>
    ''' Same device-column lookup as fetch_portsecuritydet, keyed on
    ''' "FastEthernet0/&lt;inti&gt;_sec_max". Returns "" when there is no row or no column for the
    ''' device.
    ''' </summary>
    Private Function fetch_switch_maxmacaddr(ByVal inti As Integer) As String

        Dim rvtable As DataTable
        Dim rvadapter As OleDbDataAdapter
        rvtable = New DataTable()

        Dim strtot_return As String
        Dim col As DataColumn
        Dim row As DataRow
        Dim fastenthname As String
        Dim port_state As String

        strtot_return = ""


        fastenthname = "FastEthernet0/" & inti & "_sec_max"
        Dim strssql As String

        strssql = "select * from " & rvblestble & " where Config_Variable = '" & fastenthname _
                             & "' "
        rvadapter = New OleDbDataAdapter(strssql, con)
        rvadapter.Fill(rvtable)
        For Each row In rvtable.Rows
            For Each col In rvtable.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then

                    port_state = row(col)
                    strtot_return = port_state

                    Exit For
                End If
            Next
            Exit For
        Next

        fetch_switch_maxmacaddr = strtot_return

    End Function
    ''' <summary>
    ''' Same device-column lookup, keyed on "FastEthernet0/&lt;inti&gt;_sec_violat_mode". Its value
    ''' is printed as the Security Action column.
    ''' </summary>
    Private Function fetch_switch_violationmode(ByVal inti As Integer) As String
        Dim rvtable As DataTable
        Dim rvadapter As OleDbDataAdapter
        rvtable = New DataTable()
        Dim strtempbuf As String

        Dim strtot_return As String
        Dim col As DataColumn
        Dim row As DataRow
        Dim fastenthname As String
        Dim port_state As String


        strtot_return = ""

        fastenthname = "FastEthernet0/" & inti & "_sec_violat_mode"
        Dim strssql As String

        strssql = "select * from " & rvblestble & " where Config_Variable = '" & fastenthname _
                             & "' "
        rvadapter = New OleDbDataAdapter(strssql, con)
        rvadapter.Fill(rvtable)
        For Each row In rvtable.Rows
            For Each col In rvtable.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    port_state = row(col)
                    strtot_return = port_state

                    Exit For
                End If
            Next
            Exit For
        Next
        fetch_switch_violationmode = strtot_return
    End Function
    ''' <summary>
    ''' Builds a CEF-style prefix table for the current device's interfaces that have a next-hop
    ''' device. It appends the other networks of each MPLS-enabled neighbour, then records this
    ''' device's own subnets in stripaddarr before calling fetchotheripsofthe_nexthopdev1_forcef.
    ''' </summary>
    Private Sub proctodisp_ipcefdet()
        Dim datareader As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim strdestinto As String
        Dim strgatway As String
        Dim strmask As String
        Dim strnexthopip As String
        Dim idx As Integer
        Dim llop As Integer
        Dim temp_gateway As String
        Dim strnegipdet As String
        Dim stripader As String
        Dim stripaddrs As String
        Dim totdisplay As String
        Dim othernegippsdisp As String
        strmask = ""
        strnexthopip = ""

        stripaddrs = ""
        totdisplay = ""
        othernegippsdisp = ""

        ' stripaddarr is shared module state. It restarts with one empty slot, and that last slot
        ' is always the next free position, because each append fills it and then grows the array
        ' by one.
        ReDim stripaddarr(0)


        Dim loopintrefdev As Integer

        ReDim deviceinfoarr(0)

        loopintrefdev = functoret_devnumfrom_routdevtable(deviceused)

        cmd = New OleDbCommand("select int_name,next_hop_devname,next_hopip from " & riptbl & " where ref=" & loopintrefdev _
                             & " and next_hop_devname<>'UA'", con)
        datareader = cmd.ExecuteReader
        totdisplay = "Prefix                Next Hop              Interface" & vbCrLf
        While datareader.Read
            strdestinto = datareader.Item(0)
            ' A row whose interface fails the MPLS check empties totdisplay, header included. So
            ' the second query and its extra lines run only when the final row passed the check.
            If (checkmplsenabled(datareader.Item(0), loopintrefdev, deviceused)) = True Then
                strgatway = datareader.Item(1)
                strnexthopip = datareader.Item(2)
                totdisplay = totdisplay & fetch_negipnetworkaddrdet1(strgatway, strnexthopip, _
                                                             strdestinto)
            Else
                totdisplay = ""
            End If
        End While

        datareader.Close()
        If totdisplay <> "" Then
            cmd = New OleDbCommand("select ip,mask from " & riptbl & " where ref=" _
                            & loopintrefdev & " and ip<>'UA'", con)
            datareader = cmd.ExecuteReader

            While datareader.Read
                strdestinto = datareader.Item(0)
                strmask = datareader.Item(1)
                strdestinto = subnetanding(strdestinto, strmask)

                stripaddarr(UBound(stripaddarr)) = strdestinto
                ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)
            End While
            datareader.Close()

            othernegippsdisp = fetchotheripsofthe_nexthopdev1_forcef()
        End If
        buffer1 = totdisplay & othernegippsdisp & vbCrLf
    End Sub
    ''' <summary>
    ''' Shows a TACACS block when the first aaaservtbl row for the device has a server in column 4.
    ''' The key comes from column 5. Timeout and retransmit are fixed text.
    ''' </summary>
    Private Sub procto_disptacacsdet()
        Dim cmd As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim loopintrefdev As Integer
        Dim sttemp_key As String
        Dim sttemp_serv As String


        Dim tacacs_disp As String
        tacacs_disp = ""
        sttemp_key = ""
        sttemp_serv = ""

        loopintrefdev = functoret_devnumfrom_routdevtable(deviceused)

        cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & loopintrefdev, con)
        datareader = cmd.ExecuteReader

        If datareader.HasRows = True Then
            datareader.Read()
            ' DBNull columns become "" first, so a missing server makes the whole block empty.
            sttemp_serv = IIf(IsDBNull(datareader.Item(4)), "", datareader.Item(4))
            sttemp_key = IIf(IsDBNull(datareader.Item(5)), "", datareader.Item(5))

            If sttemp_serv = "" Then
                tacacs_disp = ""
            Else
                tacacs_disp = "TACACS Configuration:" & vbCrLf & "---------------------" & vbCrLf _
                    & "Key        = " & sttemp_key & vbCrLf & "Timeout    = 5 seconds" & vbCrLf & _
                    "Retransmit = 2 times" & vbCrLf & "Server            (Status)" & vbCrLf & "--------------------------" & vbCrLf & sttemp_serv & _
                    Space(18 - Len(sttemp_serv)) & "primary"
            End If

        Else
            tacacs_disp = ""
        End If

        datareader.Close()

        buffer1 = tacacs_disp & vbCrLf
    End Sub
    ''' <summary>
    ''' Reads the privilege level from column 8 of the first aaaservtbl row, with DBNull read as 0.
    ''' When a row exists, the text ends up as "Current privilege level is N", even for 0. Only a
    ''' missing row gives "privilege level is not set".
    ''' </summary>
    Private Sub procto_dispprevilegelevel()
        Dim cmd As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim loopintrefdev As Integer
        Dim intprivlevel As Integer
        Dim strtempdisp As String
        strtempdisp = ""

        loopintrefdev = functoret_devnumfrom_routdevtable(deviceused)

        cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & loopintrefdev, con)
        datareader = cmd.ExecuteReader

        If datareader.HasRows = True Then
            datareader.Read()

            intprivlevel = IIf(IsDBNull(datareader.Item(8)), 0, datareader.Item(8))

            If intprivlevel = 0 Then
                strtempdisp = "privilege level is not set"
            Else
                strtempdisp = "privilege level is not set"
            End If

            strtempdisp = "Current privilege level is " & intprivlevel
        Else
            strtempdisp = "privilege level is not set"
        End If
        datareader.Close()

        buffer1 = strtempdisp & vbCrLf
    End Sub
    ''' <summary>
    ''' Lists forwarding entries only for this device's riptbl rows whose ip equals mpls_ip and
    ''' whose interface passes checkmplsenabled. Unlike mpls_forwardingtabledet, it neither resets
    ''' stripaddarr nor adds the neighbour's other addresses.
    ''' </summary>
    Private Sub mpls_forwardingtabledet_foragivenip(ByVal mpls_ip As String)
        Dim datareader As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim strdestinto As String
        Dim strgatway As String

        Dim strnexthopip As String

        Dim temp_gateway As String

        Dim totdisplay As String
        Dim loopintrefdev As Integer
        totdisplay = ""
        strnexthopip = ""


        loopintrefdev = functoret_devnumfrom_routdevtable(deviceused)

        cmd = New OleDbCommand("select int_name,next_hop_devname,next_hopip from " & riptbl & " where ref=" & loopintrefdev _
                             & " and ip=?", con)
        cmd.Parameters.AddWithValue("@ip", If(mpls_ip, ""))
        datareader = cmd.ExecuteReader
        ' The header has no trailing newline, so each entry below is preceded by vbCrLf instead.
        totdisplay = "Local Tag  Outgoing Tag  Prefix or tunnel Id   Out going interface   Next hop"
        While datareader.Read
            strdestinto = datareader.Item(0)
            If (checkmplsenabled(datareader.Item(0), loopintrefdev, deviceused)) = True Then
                strgatway = datareader.Item(1)
                strnexthopip = datareader.Item(2)
                totdisplay = totdisplay & vbCrLf & fetch_negipnetworkaddrdet(strgatway, strnexthopip, _
                                                             strdestinto)
            End If
        End While


        datareader.Close()
        buffer1 = totdisplay & vbCrLf
    End Sub
    ''' <summary>
    ''' Builds the MPLS forwarding table for the current device. It follows the same steps as
    ''' proctodisp_ipcefdet but uses fetch_negipnetworkaddrdet and fetchotheripsofthe_nexthopdev for
    ''' the rows and extra lines.
    ''' </summary>
    Private Sub mpls_forwardingtabledet()
        Dim datareader As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim strdestinto As String
        Dim strgatway As String

        Dim strnexthopip As String

        Dim temp_gateway As String
        Dim strnegipdet As String
        Dim stripader As String
        Dim stripaddrs As String
        Dim totdisplay As String
        Dim othernegippsdisp As String
        Dim loopintrefdev As Integer
        totdisplay = ""
        strnexthopip = ""

        stripaddrs = ""
        othernegippsdisp = ""

        ReDim stripaddarr(0)

        ReDim deviceinfoarr(0)

        loopintrefdev = functoret_devnumfrom_routdevtable(deviceused)

        cmd = New OleDbCommand("select int_name,next_hop_devname,next_hopip from " & riptbl & " where ref=" & loopintrefdev _
                             & " and next_hop_devname<>'UA'", con)
        datareader = cmd.ExecuteReader
        totdisplay = "Local Tag  Outgoing Tag  Prefix or tunnel Id   Out going interface   Next hop" & vbCrLf
        While datareader.Read
            strdestinto = datareader.Item(0)
            If (checkmplsenabled(datareader.Item(0), loopintrefdev, deviceused)) = True Then
                strgatway = datareader.Item(1)
                strnexthopip = datareader.Item(2)
                totdisplay = totdisplay & fetch_negipnetworkaddrdet(strgatway, strnexthopip, _
                                                             strdestinto)
            Else
                ' As in the CEF routine, a non-MPLS row empties everything collected so far. The
                ' subnet pass runs only if the last row passed.
                totdisplay = ""
            End If
        End While
        datareader.Close()
        If totdisplay <> "" Then
            cmd = New OleDbCommand("select ip,mask from " & riptbl & " where ref=" _
                            & loopintrefdev & " and ip<>'UA'", con)
            datareader = cmd.ExecuteReader
            While datareader.Read
                strdestinto = datareader.Item(0)
                temp_gateway = datareader.Item(1)
                strdestinto = subnetanding(strdestinto, temp_gateway)
                stripaddarr(UBound(stripaddarr)) = strdestinto
                ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)

            End While
            datareader.Close()

            othernegippsdisp = fetchotheripsofthe_nexthopdev()
        End If
        buffer1 = totdisplay & othernegippsdisp & vbCrLf
    End Sub
    ''' <summary>
    ''' For one neighbour reached through strdevintname, lists each of the neighbour's MPLS-enabled
    ''' interfaces except the one addressed strnegip. Each line gives the prefix, then strnegip as
    ''' next hop, then the local interface name. Each listed prefix is also appended to stripaddarr,
    ''' so callers must have reset that array first.
    ''' </summary>
    Private Function fetch_negipnetworkaddrdet1(ByVal strnegdevname As String, ByVal strnegip As String, ByVal strdevintname As String) As String

        Dim datareader As OleDbDataReader
        Dim rnover As Integer
        Dim cmd As OleDbCommand
        Dim stripaddr As String


        Dim ot_neg_ip As String
        Dim temp_mask As String
        Dim ener_intname As String
        Dim fetchreset As String
        Dim temp_stripaddr As String
        Dim outgoing_intface As String
        Dim negip_zero As String
        Dim strNwTble As String
        Dim temp_loopintrefdev As Integer


        negip_zero = ""
        stripaddr = ""
        fetchreset = ""

        ener_intname = strdevintname
        ' The local interface name is passed through functocheck_waninterfaces once, before the
        ' loop, so every line shows the same converted name.
        ener_intname = functocheck_waninterfaces(ener_intname)

        temp_loopintrefdev = functoret_devnumfrom_routdevtable(strnegdevname)


        ' Rows with ref equal to the neighbour's device number. The ip<>? filter drops the
        ' neighbour's interface that faces this device.
        cmd = New OleDbCommand("select * from " & riptbl & " where ref=" _
                            & temp_loopintrefdev & " and ip<>?", con)
        cmd.Parameters.AddWithValue("@ip", If(strnegip, ""))
        datareader = cmd.ExecuteReader

        While datareader.Read
            ' Column 2 is the neighbour's interface name. MPLS is checked against the neighbour
            ' device name, not deviceused.
            If (checkmplsenabled(datareader.Item(2), temp_loopintrefdev, strnegdevname)) = True Then

                outgoing_intface = datareader.Item(2)

                stripaddr = datareader.Item(3)
                ot_neg_ip = datareader.Item(4)


                temp_mask = datareader.Item(4)

                ' Interfaces whose address is "UA" are unset and produce no line.
                If stripaddr <> "UA" Then
                    Dim tagu As Integer
                    Dim tagv As Integer
                    ' Two labels are drawn from generatempls_label for each listed interface.
                    tagu = generatempls_label()
                    tagv = generatempls_label()

                    ' A loopback address is listed as it stands. Other interfaces are reduced to
                    ' their network address with the mask from column 4.
                    If InStr(UCase(outgoing_intface), "LOOPBACK") > 0 Then
                        stripaddr = stripaddr
                    Else
                        stripaddr = subnetanding(stripaddr, temp_mask)
                    End If
                    stripaddarr(UBound(stripaddarr)) = stripaddr
                    ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)


                    ' Prefix and next hop are each padded to 22 characters, matching the "Prefix /
                    ' Next Hop / Interface" header of proctodisp_ipcefdet.
                    fetchreset = fetchreset & stripaddr & Space(22 - Len(stripaddr)) & _
                    strnegip & Space(22 - Len(strnegip)) & ener_intname & vbCrLf

                End If

            End If

        End While

        datareader.Close()

        fetch_negipnetworkaddrdet1 = fetchreset
    End Function
End Module
