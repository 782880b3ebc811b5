' Simulates a telnet from the current device to an address, using module-level state and an OleDb
' connection. route_telnet first accepts the address when it belongs to start_dev on an interface
' with int_status true. Otherwise it gathers the source device's addresses and runs path_find, and
' it succeeds only when a path is found. On success, resolve_telneted_device turns the typed
' address into a host name. It then calls condtocheckfor_vtypassword to load that host's vty
' password and switch device/deviceused to the target, and update_telnetsessionid to record the
' session id and the chain of telneted hosts. Order matters: the switch must happen before
' update_telnetsessionid, which reads prevdevused and the new deviceused.
Imports System.Data
Imports System.Data.OleDb

Partial Module modcon

    ''' <summary>
    ''' Returns True when a telnet to ip_add can go ahead. The address is also kept in the
    ''' module-level des_ip, and on failure the prompt is restored.
    ''' </summary>
    Private Function route_telnet(ByVal ip_add As String) As Boolean
        Dim cmd1 As OleDbCommand
        Dim r1 As OleDbDataReader
        Dim scmds() = Split(query_rec)
        des_ip = ip_add
        Dim ret_bool As Boolean
        cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        r1 = cmd1.ExecuteReader()

        While r1.Read
            ' A direct hit needs the address, the device name start_dev and a true int_status on
            ' the same joined row. The reader is closed before resolve_telneted_device, which runs
            ' its own commands on con.
            If r1.Item(1) = des_ip And r1.Item(0) = start_dev And r1.Item(1) <> "UA" And r1.Item(2) = True Then
                ret_bool = True
                r1.Close()
                resolve_telneted_device()
                Return ret_bool
            End If
        End While

        r1.Close()

        Dim icount As Integer
        ' The same join is read twice for src_dev: once to count its usable addresses (not "UA",
        ' not empty) and once to copy them. This sizes source_dev_int exactly, so three matching
        ' rows give ReDim source_dev_int(2). With no matches the array is not resized.
        cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        r1 = cmd1.ExecuteReader()

        icount = 0
        While r1.Read
            If r1.Item(0) = src_dev And (r1.Item(1) <> "UA" And r1.Item(1) <> "") Then
                icount = icount + 1
            End If
        End While
        r1.Close()
        If icount > 0 Then
            ReDim source_dev_int(icount - 1)
        End If

        icount = 0
        cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        r1 = cmd1.ExecuteReader()

        While r1.Read
            If r1.Item(0) = src_dev And (r1.Item(1) <> "UA" And r1.Item(1) <> "") Then
                source_dev_int(icount) = r1.Item(1)
                icount = icount + 1
            End If
        End While
        r1.Close()

        Dim i As Integer
        i = 0

        ' Both path arrays are reset to a single element before path_find, because success is
        ' judged only by all_paths growing past index 0.
        ReDim all_paths_ind(i)
        all_paths_ind(i) = 0

        ReDim all_paths(0)

        find_src_dev_category()
        path_find()
        ' A one-element all_paths means no path was found. The prompt then falls back to ":" for
        ' device index 3 and "#" otherwise.
        If UBound(all_paths) <= 0 Then
            ret_bool = False
            If dev_used_ind = 3 Then
                prompt = ":"
            Else
                prompt = "#"
            End If
        Else
            resolve_telneted_device()
            ret_bool = True
        End If
        ' The hop addresses are cleared on both outcomes, so the next search starts empty.
        ip_next = ""
        ip_prev = ""
        ip_current = ""

        Return ret_bool

    End Function

    ''' <summary>
    ''' Runs only when fetch_deviceid(deviceused) returns 3. It reads the Ethernet0 next_hopip of
    ''' deviceused and looks up that address's nw_protocol in riptbl, then osiptbl, then eiiptbl.
    ''' The first value other than "d" sets src_prot and rout_tabl. If none is found, src_prot stays
    ''' "" and rout_tabl keeps its earlier value.
    ''' </summary>
    Private Sub find_src_dev_category()

        Dim cmd As OleDbCommand
        Dim r As OleDbDataReader
        Dim dev_id As Integer
        Dim next_hop As String = ""

        dev_id = fetch_deviceid(deviceused)
        src_prot = ""

        If dev_id = 3 Then

            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[int_name],[" & riptbl & "].[next_hopip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name]= ? and [" & riptbl & "].[int_name] = 'Ethernet0' ", con)
            cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            r = cmd.ExecuteReader()

            ' Only the first Ethernet0 row is used. With no row, next_hop stays "" and the three
            ' lookups search for an empty ip.
            If r.HasRows = True Then
                r.Read()
                next_hop = r.Item(2)
            End If

            r.Close()

            cmd = New OleDbCommand("SELECT nw_protocol from " & riptbl & " where ip = ? ", con)
            cmd.Parameters.AddWithValue("@ip", next_hop)
            r = cmd.ExecuteReader

            If r.HasRows = True Then
                r.Read()
                ' A protocol of "d" counts as no protocol, so the search moves on to the next
                ' table.
                If r.Item(0) <> "d" Then
                    src_prot = r.Item(0)
                    rout_tabl = riptbl
                End If

            End If
            r.Close()

            If src_prot = "" Then
                cmd = New OleDbCommand("SELECT nw_protocol from " & osiptbl & " where ip = ? ", con)
                cmd.Parameters.AddWithValue("@ip", next_hop)
                r = cmd.ExecuteReader

                If r.HasRows = True Then
                    r.Read()
                    If r.Item(0) <> "d" Then
                        src_prot = r.Item(0)
                        rout_tabl = osiptbl
                    End If

                End If
                r.Close()
            End If

            If src_prot = "" Then
                cmd = New OleDbCommand("SELECT nw_protocol from " & eiiptbl & " where ip = ? ", con)
                cmd.Parameters.AddWithValue("@ip", next_hop)
                r = cmd.ExecuteReader

                If r.HasRows = True Then
                    r.Read()
                    If r.Item(0) <> "d" Then
                        src_prot = r.Item(0)
                        rout_tabl = eiiptbl
                    End If

                End If
                r.Close()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Handles the target once a telnet is accepted: it echoes the command, switches to the target
    ''' device, sets up the password prompt and records the session.
    ''' </summary>
    Private Sub resolve_telneted_device()

        Dim cmd As OleDbCommand
        Dim r As OleDbDataReader
        Dim stripadd_host As String
        Dim scmds() = Split(query_rec)
        Dim ipv6_sp() As String

        stripadd_host = scmds(1)

        ipv6_sp = Split(stripadd_host, ".")
        If UBound(ipv6_sp) = 3 Then
            stripadd_host = find_hostname(scmds(1))
        End If
        ' Echoed while deviceused is still the source device, because the next call replaces it.
        strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & "#" & query_rec

        condtocheckfor_vtypassword(stripadd_host)

        ' Looks up the index of the device now in use. If no row matches, dev_used_ind keeps its
        ' previous value.
        cmd = New OleDbCommand("select dev_index from  device where Device_Name = ? ", con)
        cmd.Parameters.AddWithValue("@Device_Name", If(deviceused, ""))
        r = cmd.ExecuteReader()
        If r.HasRows = True Then
            r.Read()
            dev_used_ind = r.Item(0)
        End If

        r.Close()

        If dev_used_ind = 3 Then
            prompt = ":"
        End If
        ' "nill" means no vty password. Otherwise password entry is armed, and passchr gets
        ' passwdlen + 1 slots because ReDim takes an upper bound.
        If pass <> "nill" Then
            passwdlen = Len(pass)
            prompt1 = "password:"
            linepass = True
            ReDim passchr(passwdlen)
            telnetpass = True
        End If

        update_telnetsessionid()

    End Sub

    ''' <summary>
    ''' Works on two parts of rvblestble, where device names are column names. In the
    ''' telnetsession_id row, a "nill" cell under deviceused gets the next tel_id. In the
    ''' telneted_host1..3 rows, deviceused is written into the first "nill" cell under prevdevused's
    ''' column, unless one of those rows already holds it.
    ''' </summary>
    Private Sub update_telnetsessionid()

        Dim cmd As OleDbCommand
        Dim column_name As String
        Dim rvar_name As String
        Dim adapter As OleDb.OleDbDataAdapter
        Dim myTable As New DataTable
        Dim myReader As OleDbDataReader

        rvar_name = ""

        adapter = New OleDb.OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'telnetsession_id' ", con)
        adapter.Fill(myTable)

        For Each row As DataRow In myTable.Rows
            For Each column As DataColumn In myTable.Columns
                ' StrComp with vbTextCompare matches the column to deviceused without regard to
                ' case.
                If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                    If row.Item(column) = "nill" Then
                        column_name = column.ColumnName
                        tel_id = tel_id + 1
                        cmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & column_name & " = ? where Config_Variable = 'telnetsession_id' ", con)
                        cmd.Parameters.AddWithValue("@tel_id", CStr(tel_id))
                        cmd.ExecuteNonQuery()
                    End If
                    Exit For
                End If
            Next
            ' This Exit For means only the first telnetsession_id row is ever examined.
            Exit For
        Next

        myTable.Rows.Clear()
        adapter.Dispose()
        adapter = New OleDb.OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'telneted_host1' or Config_Variable = 'telneted_host2' or Config_Variable = 'telneted_host3' ", con)
        adapter.Fill(myTable)

        cmd = New OleDbCommand("SELECT * from " & rvblestble & " where Config_Variable = 'telneted_host1' or Config_Variable = 'telneted_host2' or Config_Variable = 'telneted_host3' ", con)
        myReader = cmd.ExecuteReader()

        ' The table supplies the column names, and a separate reader scans row values under the
        ' matched column.
        For Each row As DataRow In myTable.Rows
            For Each column As DataColumn In myTable.Columns
                If StrComp(column.ColumnName, prevdevused, vbTextCompare) = 0 Then
                    rvar_name = column.ColumnName
                    While myReader.Read
                        ' If deviceused is already recorded, Exit For leaves the column loop with
                        ' the reader still open. The Close after the loops covers that path.
                        If myReader.Item(rvar_name) = deviceused Then
                            Exit For
                        End If
                    End While
                    myReader.Close()
                    cmd = New OleDbCommand("SELECT * from " & rvblestble & " where Config_Variable = 'telneted_host1' or Config_Variable = 'telneted_host2' or Config_Variable = 'telneted_host3' ", con)
                    myReader = cmd.ExecuteReader()
                    While myReader.Read
                        If myReader.Item(rvar_name) = "nill" Then
                            ' Column 0 of the row is taken as its Config_Variable key for the
                            ' UPDATE.
                            column_name = myReader.Item(0)
                            cmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & rvar_name & " = ? where Config_Variable = ? ", con)
                            cmd.Parameters.AddWithValue("@host", If(deviceused, ""))
                            cmd.Parameters.AddWithValue("@Config_Variable", column_name)
                            cmd.ExecuteNonQuery()
                            Exit For
                        End If
                    End While
                    myReader.Close()
                    Exit For
                End If
            Next
            Exit For
        Next

        myReader.Close()
        adapter.Dispose()
        myTable.Rows.Clear()
    End Sub
    Private Sub checkthiscode()

    End Sub
    ''' <summary>
    ''' Reads the hostname and linevty_pass rows. It finds the column holding host_name, takes the
    ''' password from the same column of the first row returned, and makes that column's device
    ''' current. If nothing matches, the device state and pass are left unchanged.
    ''' </summary>
    Private Sub condtocheckfor_vtypassword(ByVal host_name As String)
        Dim cmd As OleDbCommand
        Dim r1 As OleDbDataReader


        cmd = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'hostname' or Config_Variable = 'linevty_pass' ", con)
        r1 = cmd.ExecuteReader()
        ' This Read consumes the first row, so the While loop searches only the rows after it.
        r1.Read()

        If rvblestble = "routervariables" Then
            Dim tmp1 As Integer
            tmp1 = r1.FieldCount

            While r1.Read
                ' In routervariables every column from 1 on is searched. Other tables are searched
                ' only at even positions, so with FieldCount 7 that is columns 2, 4 and 6.
                For i As Integer = 1 To tmp1 - 1
                    If r1.Item(i) = host_name Then
                        If r1.HasRows = False Then
                            r1.Close()
                        End If
                        cmd = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'hostname' or Config_Variable = 'linevty_pass' ", con)
                        Dim r2 As OleDbDataReader
                        r2 = cmd.ExecuteReader()
                        r2.Read()
                        ' r2 starts over at the first row, so pass comes from that row under the
                        ' matching column i.
                        pass = r2.Item(i)
                        prevdev = device
                        prevdevused = deviceused
                        ' Column names are device names, so the matched column becomes deviceused.
                        ' The old values are saved first in prevdev/prevdevused.
                        deviceused = r1.GetName(i)
                        device = host_name
                        r2.Close()
                        ' Exit While leaves both the column loop and the row loop once the first
                        ' match is found.
                        Exit While
                    End If
                Next
            End While
            r1.Close()
        Else
            Dim tmp1 As Integer
            tmp1 = r1.FieldCount

            While r1.Read
                For i As Integer = 2 To tmp1 - 1 Step 2
                    If r1.Item(i) = host_name Then
                        If r1.HasRows = False Then
                            r1.Close()
                        End If
                        cmd = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'hostname' or Config_Variable = 'linevty_pass' ", con)
                        Dim r2 As OleDbDataReader
                        r2 = cmd.ExecuteReader()
                        r2.Read()
                        pass = r2.Item(i)
                        prevdev = device
                        prevdevused = deviceused
                        deviceused = r1.GetName(i)
                        device = host_name
                        r2.Close()
                        Exit While
                    End If
                Next
            End While
            r1.Close()

        End If
        r1.Close()

    End Sub
    ''' <summary>
    ''' Maps an address to a host name in two steps. First it finds the device that owns the
    ''' address, either from the device/ip join or from the FastEthernet1_ip_address row. Then it
    ''' reads the hostname row under that device's column. If either step fails, it returns "".
    ''' </summary>
    Private Function find_hostname(ByVal stripadd As String) As String
        Dim cmd As OleDbCommand
        Dim adapter As OleDb.OleDbDataAdapter
        Dim myTable As New DataTable
        Dim myReader As OleDbDataReader
        Dim colm As String = ""
        Dim hostnm As String

        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?  ", con)
        cmd.Parameters.AddWithValue("@ip", If(stripadd, ""))
        myReader = cmd.ExecuteReader

        If myReader.HasRows = True Then
            myReader.Read()
            colm = myReader.Item(0)
        Else

            ' The fallback is used when the join has no row for the address. Here the matching
            ' column's name is the device.
            adapter = New OleDb.OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
            adapter.Fill(myTable)

            For Each row As DataRow In myTable.Rows
                For Each column As DataColumn In myTable.Columns
                    If row.Item(column) = stripadd Then
                        colm = column.ColumnName
                        ' This leaves only the column loop, so a later row with a match would
                        ' overwrite colm.
                        Exit For
                    End If
                Next
            Next

        End If

        myReader.Close()

        Dim tmp1, tmp2 As Integer

        cmd = New OleDbCommand("SELECT * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        myReader = cmd.ExecuteReader()
        myReader.Read()
        tmp1 = myReader.FieldCount

        hostnm = ""
        ' Column 0 is skipped, and only column names are compared with colm.
        For tmp2 = 1 To tmp1 - 1
            If myReader.GetName(tmp2) = colm Then
                hostnm = myReader.Item(tmp2)
                Exit For
            End If
        Next

        myReader.Close()
        find_hostname = hostnm
        Exit Function
    End Function

    ''' <summary>
    ''' Gives the interface_type interface of deviceused a link-local address. The address is built
    ''' from the count of existing non-"UA" link-local addresses plus one, e.g. two existing ones
    ''' give "FE80:0000:0000:0000:0000:FEFF:FE00:0003". Counts of 9999 or more produce more than
    ''' four digits in the last group.
    ''' </summary>
    Private Sub updateipv6_linklocaladdr()

        Dim cmd As OleDbCommand
        Dim dev_id As Int32
        Dim r As OleDbDataReader
        Dim fast_instancenumber As Integer
        Dim inst_num As String

        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        r = cmd.ExecuteReader
        If r.HasRows = True Then
            r.Read()
            ' Column 0 of the device row is used as the ref. If the device is not found, dev_id
            ' stays 0.
            dev_id = r.Item(0)
        End If
        r.Close()

        cmd = New OleDbCommand("select count(link_localaddr) from IPV_Info where link_localaddr<>'UA'", con)
        r = cmd.ExecuteReader()
        r.Read()

        fast_instancenumber = r.Item(0)
        If fast_instancenumber <> 0 Then
            fast_instancenumber = fast_instancenumber + 1
        Else
            fast_instancenumber = fast_instancenumber + 1
        End If
        inst_num = "FE80:0000:0000:0000:0000:FEFF:FE00:" & fast_instancenumber.ToString("D4")
        cmd = New OleDbCommand("update IPV_Info set ipv6_enable=1 , link_localaddr=? where int_name=? and ref=?", con)
        cmd.Parameters.AddWithValue("@link_localaddr", inst_num)
        cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        cmd.Parameters.AddWithValue("@ref", dev_id)
        cmd.ExecuteNonQuery()

        ' The module-level scmds, not a local split, decides whether "ipv6 enable" is echoed to
        ' the console.
        If scmds(0) = "ipv6" And scmds(1) = "enable" Then
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & interface_type & "#ipv6 enable"
        End If
    End Sub

End Module
