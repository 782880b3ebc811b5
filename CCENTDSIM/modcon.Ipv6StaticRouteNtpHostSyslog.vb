' Turns one typed configuration command, held in query_rec, into row changes in the OLE DB
' database for the device named by deviceused. Each routine splits query_rec on single spaces and
' reads tokens by position. It resolves the device number through
' functoret_devnumfrom_routdevtable, then usually runs a select followed by an update or an
' insert, so a device keeps one row per lookup key. The routines share the open connection con and
' module-level values such as query_rec, deviceused, prflen, stripvaddr, interface_type, riptbl,
' rvblestble and response. Callers must set query_rec and deviceused before calling any routine.
Imports System.Data.OleDb
Imports System.Windows.Forms

Imports System.Management
Imports System.Management.Instrumentation
Imports CiscoConfProfCCENTDemo
Imports dllfornetdes
Partial Module modcon

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal, so it's becomes
    ''' it''s. Every string value below passes through here. Numbers are put into the SQL text
    ''' directly, either as Integer or through CInt.
    ''' </summary>
    Private Function escape_sqlquote(ByVal strvalue As String) As String
        Return Replace(strvalue, "'", "''")
    End Function

    ''' <summary>
    ''' Handles commands whose second token is master or server, with the value in the third token.
    ''' For example, "ntp master 3" stores 3 in ntp_master, and "ntp server X" stores X in
    ''' ntp_server. Any other second token, or a command of one word, changes nothing.
    ''' </summary>
    Private Sub update_ntp_details()
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim dev_num As Integer

        ' Every row written below is tagged with this number in the ref column, so lookups and
        ' updates stay scoped to the current device.
        dev_num = functoret_devnumfrom_routdevtable(deviceused)
        Dim strtmp() As String = Split(query_rec, " ")
        If UBound(strtmp) > 0 Then
            If strtmp(1) = "master" Then
                ' The lookup matches on the device only, so an existing row for the device takes
                ' the new value instead of gaining another row.
                cmd = New OleDbCommand("select * from tbl_ntp where ref=" & dev_num, con)
                reader = cmd.ExecuteReader
                If reader.HasRows = True Then
                    ' CInt parses the third token, so a value that is not numeric raises an error
                    ' before any SQL runs.
                    cmd = New OleDbCommand("update tbl_ntp set ntp_master=" & CInt(strtmp(2)) & " where ref=" & dev_num, con)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into tbl_ntp(ntp_master,ref) values(" & CInt(strtmp(2)) & "," & dev_num & ")", con)
                    cmd.ExecuteNonQuery()
                End If
                reader.Close()
            ElseIf strtmp(1) = "server" Then
                ' Unlike the master branch, the lookup matches on the value: a new server name
                ' adds a row instead of replacing the old one.
                cmd = New OleDbCommand("select * from tbl_ntp where ntp_server='" & escape_sqlquote(strtmp(2)) & "' and ref=" & dev_num, con)
                reader = cmd.ExecuteReader
                If reader.HasRows = True Then
                    ' The update filters on ref alone, so it rewrites ntp_server in every row of
                    ' the device, not only in the row the select matched.
                    cmd = New OleDbCommand("update tbl_ntp set ntp_server='" & escape_sqlquote(strtmp(2)) & "' where ref=" & dev_num, con)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into tbl_ntp(ntp_server,ref) values('" & escape_sqlquote(strtmp(2)) & "'," & dev_num & ")", con)
                    cmd.ExecuteNonQuery()
                End If
                reader.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes a static IPv6 route in one of two forms, told apart by token count. Five tokens
    ''' (UBound 4), such as "no ipv6 route D N", match the destination and next hop as typed. Six
    ''' tokens match the destination plus the interface held in interface_type.
    ''' </summary>
    Private Sub remove_ipv6_staticroutetable()
        Dim cmd As OleDbCommand
        Dim dev_num As Integer
        dev_num = functoret_devnumfrom_routdevtable(deviceused)

        Dim strtmp() As String = Split(query_rec, " ")
        If UBound(strtmp) > 0 Then
            If UBound(strtmp) = 4 Then

                ' The match is on destentip and destentnxthop, the columns that
                ' update_ipv6_staticroutetable fills with the raw typed text. A route is therefore
                ' found only when it is typed the same way it was added, not by its normalised
                ' address.
                cmd = New OleDbCommand("delete from ipv6_static_route where destentip='" & escape_sqlquote(strtmp(3)) & "' and destentnxthop='" & escape_sqlquote(strtmp(4)) & "' and refdev=" & dev_num, con)
                cmd.ExecuteNonQuery()
            ElseIf UBound(strtmp) = 5 Then

                ' The sixth token is not read here. The interface comes from interface_type, which
                ' must already hold the interface parsed from this command.
                cmd = New OleDbCommand("delete from ipv6_static_route where destentip='" & escape_sqlquote(strtmp(3)) & "' and nexthop_interface='" & escape_sqlquote(interface_type) & "' and refdev=" & dev_num, con)
                cmd.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds or replaces a static IPv6 route for the device. Four tokens (UBound 3) give "ipv6 route
    ''' D N" with an address next hop. Five tokens give an interface next hop taken from
    ''' interface_type. Rows are keyed by device plus the normalised destination, so adding the same
    ''' destination again overwrites the row.
    ''' </summary>
    Private Sub update_ipv6_staticroutetable()
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim dest_ipadd As String
        Dim destentip As String
        Dim destentnxthop As String

        Dim nexthop_ipadd As String
        Dim dev_num As Integer
        Dim dest_mask As String
        ' The prefix length comes from prflen, which must already be set for this command. It is
        ' replaced by "64" only in the default-route case further down.
        dest_mask = prflen

        dev_num = functoret_devnumfrom_routdevtable(deviceused)

        Dim strtmp() As String = Split(query_rec, " ")
        dest_ipadd = ""
        destentip = ""


        If UBound(strtmp) > 0 Then
            If UBound(strtmp) = 3 Then

                ' The default route "::/0" is stored literally. Any other destination is
                ' normalised by formatipv6add, while destentip keeps the text as typed for later
                ' deletes.
                If strtmp(2) = "::/0" Then
                    dest_ipadd = strtmp(2)
                    destentip = dest_ipadd
                Else
                    destentip = strtmp(2)
                    dest_ipadd = formatipv6add(strtmp(2))
                End If

                destentnxthop = strtmp(3)
                ' The next hop is stored twice: padded into full groups in nexthop_ipadd, and raw
                ' in destentnxthop.
                nexthop_ipadd = format_nxthopipv6addr(strtmp(3))
                cmd = New OleDbCommand("select * from ipv6_static_route where refdev=" & dev_num & " and dest_ipadd ='" & escape_sqlquote(dest_ipadd) & "'", con)
                reader = cmd.ExecuteReader

                If reader.HasRows = True Then

                    ' When stripvaddr is empty and the route is the default, the mask becomes
                    ' "64". Here strtmp(2) equals dest_ipadd, so the two update statements differ
                    ' only in the mask they write.
                    If stripvaddr = "" And strtmp(2) = "::/0" Then
                        dest_mask = "64"
                        cmd = New OleDbCommand("update ipv6_static_route set dest_ipadd='" & escape_sqlquote(strtmp(2)) & "',dest_mask='" & escape_sqlquote(dest_mask) & "',nexthop_ipadd='" & escape_sqlquote(nexthop_ipadd) & "',destentip='" & escape_sqlquote(destentip) & "',destentnxthop='" & escape_sqlquote(destentnxthop) & "' where refdev=" & dev_num & " and dest_ipadd='" & escape_sqlquote(dest_ipadd) & "'", con)
                    Else

                        cmd = New OleDbCommand("update ipv6_static_route set dest_ipadd='" & escape_sqlquote(dest_ipadd) & "',dest_mask='" & escape_sqlquote(dest_mask) & "',nexthop_ipadd='" & escape_sqlquote(nexthop_ipadd) & "',destentip='" & escape_sqlquote(destentip) & "',destentnxthop='" & escape_sqlquote(destentnxthop) & "' where refdev=" & dev_num & " and dest_ipadd='" & escape_sqlquote(dest_ipadd) & "'", con)

                    End If

                    cmd.ExecuteNonQuery()
                Else

                    If stripvaddr = "" And strtmp(2) = "::/0" Then
                        dest_mask = "64"
                        cmd = New OleDbCommand("insert into ipv6_static_route(dest_ipadd,dest_mask,nexthop_ipadd,refdev,destentip,destentnxthop) values('" & escape_sqlquote(strtmp(2)) & "','" & escape_sqlquote(dest_mask) & "','" & escape_sqlquote(nexthop_ipadd) & "'," & dev_num & ",'" & escape_sqlquote(destentip) & "','" & escape_sqlquote(destentnxthop) & "')", con)
                    Else

                        cmd = New OleDbCommand("insert into ipv6_static_route(dest_ipadd,dest_mask,nexthop_ipadd,refdev,destentip,destentnxthop) values('" & escape_sqlquote(dest_ipadd) & "','" & escape_sqlquote(dest_mask) & "','" & escape_sqlquote(nexthop_ipadd) & "'," & dev_num & ",'" & escape_sqlquote(destentip) & "','" & escape_sqlquote(destentnxthop) & "')", con)
                    End If
                    cmd.ExecuteNonQuery()
                End If
                reader.Close()
            ElseIf UBound(strtmp) = 4 Then

                If strtmp(2) = "::/0" Then
                    dest_ipadd = strtmp(2)
                    destentip = dest_ipadd
                Else
                    destentip = strtmp(2)
                    dest_ipadd = formatipv6add(strtmp(2))
                End If

                ' Same lookup key as the four-token form, so an interface route to a destination
                ' replaces an address route to it, and the reverse also holds. Only the columns
                ' listed are written, so an older nexthop_ipadd or destentnxthop stays in the row.
                cmd = New OleDbCommand("select * from ipv6_static_route where refdev=" & dev_num & " and dest_ipadd ='" & escape_sqlquote(dest_ipadd) & "'", con)
                reader = cmd.ExecuteReader
                If reader.HasRows = True Then

                    If stripvaddr = "" And strtmp(2) = "::/0" Then
                        dest_mask = "64"
                        cmd = New OleDbCommand("update ipv6_static_route set dest_ipadd='" & escape_sqlquote(strtmp(2)) & "',dest_mask='" & escape_sqlquote(dest_mask) & "',nexthop_interface='" & escape_sqlquote(interface_type) & "',destentip='" & escape_sqlquote(destentip) & "' where refdev=" & dev_num & " and dest_ipadd='" & escape_sqlquote(dest_ipadd) & "'", con)
                    Else

                        cmd = New OleDbCommand("update ipv6_static_route set dest_ipadd='" & escape_sqlquote(dest_ipadd) & "',dest_mask='" & escape_sqlquote(dest_mask) & "',nexthop_interface='" & escape_sqlquote(interface_type) & "',destentip='" & escape_sqlquote(destentip) & "' where refdev=" & dev_num & " and dest_ipadd='" & escape_sqlquote(dest_ipadd) & "'", con)

                    End If

                    cmd.ExecuteNonQuery()
                Else
                    If stripvaddr = "" And strtmp(2) = "::/0" Then
                        dest_mask = "64"
                        cmd = New OleDbCommand("insert into ipv6_static_route(dest_ipadd,dest_mask,nexthop_interface,refdev,destentip) values('" & escape_sqlquote(strtmp(2)) & "','" & escape_sqlquote(dest_mask) & "','" & escape_sqlquote(interface_type) & "'," & dev_num & ",'" & escape_sqlquote(destentip) & "')", con)
                    Else

                        cmd = New OleDbCommand("insert into ipv6_static_route(dest_ipadd,dest_mask,nexthop_interface,refdev,destentip) values('" & escape_sqlquote(dest_ipadd) & "','" & escape_sqlquote(dest_mask) & "','" & escape_sqlquote(interface_type) & "'," & dev_num & ",'" & escape_sqlquote(destentip) & "')", con)
                    End If
                    cmd.ExecuteNonQuery()
                End If
                reader.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Expands a next-hop IPv6 address so that every group has four digits. Without "::", each
    ''' colon-separated group is padded with leading zeros and the trailing colon is trimmed, so
    ''' 2001:db8:0:1 becomes 2001:0db8:0000:0001. With "::", the two sides are padded by insertzeros
    ''' and the gap is filled with zero groups.
    ''' </summary>
    Private Function format_nxthopipv6addr(ByVal strtmpaddr As String) As String
        Dim pos As Integer
        Dim ipadd As String = ""

        Dim strsplit() As String
        Dim strsplit1() As String

        Dim i As Integer
        Dim part1 As String = ""
        Dim firstpart As String
        Dim secondpart As String = ""
        Dim addzeros As String = ""
        Dim finalipaddress As String

        Dim ipadd_part As String = ""

        pos = InStr(strtmpaddr, "::")
        If pos = 0 Then

            strsplit = Split(strtmpaddr, ":")
            If UBound(strsplit) > 0 Then
                For i = 0 To UBound(strsplit)
                    If Len(strsplit(i)) = 1 Then
                        strsplit(i) = "000" & strsplit(i)
                    ElseIf Len(strsplit(i)) = 2 Then
                        strsplit(i) = "00" & strsplit(i)
                    ElseIf Len(strsplit(i)) = 3 Then
                        strsplit(i) = "0" & strsplit(i)
                    End If
                    ipadd = ipadd & strsplit(i) & ":"
                Next
            End If
            ' After the loop, each group adds its digits plus a colon to ipadd, so these length
            ' tests look at that running text before the trailing colon is removed below.
            If Len(ipadd) > 0 And Len(ipadd) = 4 Then
                ipadd = ipadd & ":0000:0000:0000"
            ElseIf Len(ipadd) > 0 And Len(ipadd) = 9 Then
                ipadd = ipadd & ":0000:0000"
            ElseIf Len(ipadd) > 0 And Len(ipadd) = 14 Then
                ipadd = ipadd & ":0000"
            End If
            ipadd = Left(ipadd, Len(ipadd) - 1)
        ElseIf pos > 0 Then

            strsplit1 = Split(strtmpaddr, "::")
            ' part1 is built but not read again in this function.
            part1 = strsplit1(0) & ":" & strsplit1(1)
            firstpart = insertzeros(strsplit1(0))
            If strsplit1(1) <> "" Then
                secondpart = insertzeros(strsplit1(1))
            End If

            If secondpart <> "" Then
                ipadd_part = firstpart & ":" & secondpart
            Else
                ipadd_part = firstpart
            End If

            ' Each full group is four characters, and groups are joined by colons, so length 4
            ' means one group, 9 two, 14 three, and so on up to 34 for seven. The filler gives the
            ' count of zero groups needed to reach eight: seven for one group, six for two, down
            ' to one for seven.
            If Len(ipadd_part) = 9 Then
                addzeros = ":0000:0000:0000:0000:0000:0000:"
            ElseIf Len(ipadd_part) = 14 Then
                addzeros = ":0000:0000:0000:0000:0000:"
            ElseIf Len(ipadd_part) = 19 Then
                addzeros = ":0000:0000:0000:0000:"
            ElseIf Len(ipadd_part) = 24 Then
                addzeros = ":0000:0000:0000:"
            ElseIf Len(ipadd_part) = 34 Then
                addzeros = ":0000:"
            ElseIf Len(ipadd_part) = 29 Then
                addzeros = ":0000:0000:"
            ElseIf Len(ipadd_part) = 4 Then
                addzeros = ":0000:0000:0000:0000:0000:0000:0000:"
            End If

            ' The filler starts and ends with a colon, so it fits between the two sides. With
            ' nothing after "::", the filler's trailing colon is trimmed instead, so 2001:0db8
            ' becomes 2001:0db8 followed by six :0000 groups.
            If secondpart <> "" Then
                finalipaddress = firstpart & addzeros & secondpart
                ipadd = finalipaddress
            Else
                finalipaddress = firstpart & addzeros
                finalipaddress = Left(finalipaddress, Len(finalipaddress) - 1)
                ipadd = finalipaddress
            End If

        End If

        format_nxthopipv6addr = ipadd
    End Function

    ''' <summary>
    ''' Handles "ip host NAME IP", with the name in token 2 and the address in token 3. The address
    ''' must be a next_hopip in riptbl, and the device owning it must have that hostname. Otherwise
    ''' response gets an error text and nothing is written.
    ''' </summary>
    Private Sub update_router_hosttable()
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim dev_num As Integer
        Dim dev_num2 As Integer
        Dim devname As String = ""

        dev_num = functoret_devnumfrom_routdevtable(deviceused)
        Dim strtmp() As String = Split(query_rec, " ")
        If UBound(strtmp) > 0 Then
            cmd = New OleDbCommand("select * from " & riptbl & " where next_hopip='" & escape_sqlquote(strtmp(3)) & "'", con)
            reader = cmd.ExecuteReader

            If reader.HasRows = False Then
                response = "Host device is not configured with this ip address"
                reader.Close()
                Exit Sub
            End If
            reader.Read()
            ' Column index 5 of the first matching riptbl row is taken as the name of the device
            ' that owns the address.
            devname = reader(5)
            dev_num2 = functoret_devnumfrom_routdevtable(devname)
            Dim status As Boolean = check_hostname_matches(strtmp(2), devname)
            If status = False Then
                response = "Host name doesnot match, please check"
                reader.Close()
                Exit Sub
            End If

            ' An identical row is deleted and then inserted again, so the table ends with exactly
            ' one row for this device, name and address either way.
            Dim exist As Boolean = check_hostnameandipaddress_existsinhosttable(dev_num, strtmp(2), strtmp(3))
            If exist = False Then
                cmd = New OleDbCommand("insert into host_table(host_name,IPAddress,Dev_ref) values('" & escape_sqlquote(strtmp(2)) & "','" & escape_sqlquote(strtmp(3)) & "'," & dev_num & ")", con)
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("delete * from host_table where Dev_ref=" & dev_num & " and host_name='" & escape_sqlquote(strtmp(2)) & "' and IPAddress='" & escape_sqlquote(strtmp(3)) & "'", con)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("insert into host_table(host_name,IPAddress,Dev_ref) values('" & escape_sqlquote(strtmp(2)) & "','" & escape_sqlquote(strtmp(3)) & "'," & dev_num & ")", con)
                cmd.ExecuteNonQuery()
            End If
            reader.Close()
        End If
    End Sub
    ''' <summary>
    ''' Sets password limits for the device from the first tokens. "service" turns encryption on and
    ''' "security" sets the minimum length from token 3. For example, "security passwords min-length
    ''' 8" stores 8. The "no" forms change only an existing row, turning encryption off or storing
    ''' -1 as the length.
    ''' </summary>
    Private Sub update_user_passwd_limit()
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim dev_num As Integer
        dev_num = functoret_devnumfrom_routdevtable(deviceused)
        Dim strtmp() As String = Split(query_rec, " ")
        If UBound(strtmp) > 0 Then
            If strtmp(0) = "service" Then
                cmd = New OleDbCommand("select * from tbl_passwd_limit where ref=" & dev_num, con)

                reader = cmd.ExecuteReader
                If reader.HasRows = True Then
                    cmd = New OleDbCommand("update tbl_passwd_limit set secpass_encryption = true where ref=" & dev_num, con)
                    cmd.ExecuteNonQuery()
                Else
                    ' Joining True into the text puts the word True into the SQL statement.
                    cmd = New OleDbCommand("insert into tbl_passwd_limit(secpass_encryption,ref) values(" & True & "," & dev_num & ")", con)
                    cmd.ExecuteNonQuery()
                End If
                reader.Close()
            ElseIf strtmp(0) = "security" Then
                cmd = New OleDbCommand("select * from tbl_passwd_limit where ref=" & dev_num, con)

                reader = cmd.ExecuteReader
                If reader.HasRows = True Then
                    cmd = New OleDbCommand("update tbl_passwd_limit set secpass_minlength=" & CInt(strtmp(3)) & " where ref=" & dev_num, con)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into tbl_passwd_limit(secpass_minlength,ref) values(" & CInt(strtmp(3)) & "," & dev_num & ")", con)
                    cmd.ExecuteNonQuery()
                End If
                reader.Close()
            ElseIf strtmp(0) = "no" And strtmp(1) = "service" Then
                cmd = New OleDbCommand("select * from tbl_passwd_limit where ref=" & dev_num, con)

                reader = cmd.ExecuteReader
                If reader.HasRows = True Then
                    cmd = New OleDbCommand("update tbl_passwd_limit set secpass_encryption = false where ref=" & dev_num, con)
                    cmd.ExecuteNonQuery()
                End If
                reader.Close()

            ElseIf strtmp(0) = "no" And strtmp(1) = "security" Then
                cmd = New OleDbCommand("select * from tbl_passwd_limit where ref=" & dev_num, con)

                reader = cmd.ExecuteReader
                If reader.HasRows = True Then
                    ' -1 marks the minimum length as cleared, since the "no" form keeps the row
                    ' rather than deleting it.
                    cmd = New OleDbCommand("update tbl_passwd_limit set secpass_minlength = -1 where ref=" & dev_num, con)
                    cmd.ExecuteNonQuery()
                End If
                reader.Close()

            End If
        End If
    End Sub
    ''' <summary>
    ''' Records syslog settings in a single syslog_info row per device. Two tokens give "logging on"
    ''' or "logging HOST". Three tokens give "logging trap LEVEL" or "logging facility NAME". Any
    ''' command starting "service timestamps" sets the timestamp flag. Each branch updates the row
    ''' if check_data_existsin_syslogtbl finds one, and inserts it otherwise.
    ''' </summary>
    Private Sub update_syslog_table()
        Dim cmd As OleDbCommand
        Dim dev_num As Integer
        dev_num = functoret_devnumfrom_routdevtable(deviceused)
        Dim strtmp() As String
        strtmp = Split(query_rec, " ")
        If UBound(strtmp) > 0 Then
            If strtmp(0) = "logging" And UBound(strtmp) = 1 Then
                If strtmp(1) = "on" Then

                    If check_data_existsin_syslogtbl(dev_num) = True Then
                        cmd = New OleDbCommand("update syslog_info set syslog_logging= true where ref=" & dev_num, con)
                        cmd.ExecuteNonQuery()
                    Else
                        cmd = New OleDbCommand("insert into syslog_info(syslog_logging,ref) values(" & True & "," & dev_num & ")", con)
                        cmd.ExecuteNonQuery()
                    End If

                Else

                    If check_data_existsin_syslogtbl(dev_num) = True Then
                        cmd = New OleDbCommand("update syslog_info set syslog_host='" & escape_sqlquote(strtmp(1)) & "' where ref=" & dev_num, con)
                        cmd.ExecuteNonQuery()
                    Else
                        cmd = New OleDbCommand("insert into syslog_info(syslog_host,ref) values('" & escape_sqlquote(strtmp(1)) & "'," & dev_num & ")", con)
                        cmd.ExecuteNonQuery()
                    End If

                End If
            ElseIf strtmp(0) = "logging" And UBound(strtmp) = 2 Then
                If strtmp(1) = "trap" Then

                    If check_data_existsin_syslogtbl(dev_num) = True Then
                        cmd = New OleDbCommand("update syslog_info set syslog_traplevel='" & escape_sqlquote(strtmp(2)) & "' where ref=" & dev_num, con)
                        cmd.ExecuteNonQuery()
                    Else
                        cmd = New OleDbCommand("insert into syslog_info(syslog_traplevel,ref) values('" & escape_sqlquote(strtmp(2)) & "'," & dev_num & ")", con)
                        cmd.ExecuteNonQuery()
                    End If

                ElseIf strtmp(1) = "facility" Then

                    If check_data_existsin_syslogtbl(dev_num) = True Then
                        cmd = New OleDbCommand("update syslog_info set syslog_facility='" & escape_sqlquote(strtmp(2)) & "' where ref=" & dev_num, con)
                        cmd.ExecuteNonQuery()
                    Else
                        cmd = New OleDbCommand("insert into syslog_info(syslog_facility,ref) values('" & escape_sqlquote(strtmp(2)) & "'," & dev_num & ")", con)
                        cmd.ExecuteNonQuery()
                    End If

                End If

            ElseIf strtmp(0) = "service" And strtmp(1) = "timestamps" Then

                If check_data_existsin_syslogtbl(dev_num) = True Then
                    cmd = New OleDbCommand("update syslog_info set syslog_timestamp=true where ref=" & dev_num, con)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into syslog_info(syslog_timestamp,ref) values(" & True & "," & dev_num & ")", con)
                    cmd.ExecuteNonQuery()
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns whether the device already has a syslog_info row. The syslog updates use this to
    ''' choose between update and insert. The reader is closed before returning.
    ''' </summary>
    Private Function check_data_existsin_syslogtbl(ByVal intdevnum As Integer) As Boolean

        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        cmd = New OleDbCommand("select * from syslog_info where ref=" & intdevnum, con)

        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            check_data_existsin_syslogtbl = True
        Else
            check_data_existsin_syslogtbl = False
        End If
        reader.Close()
    End Function
    ''' <summary>
    ''' Returns whether the host table already holds this exact device, name and address.
    ''' update_router_hosttable uses it to pick between a plain insert and a delete followed by an
    ''' insert.
    ''' </summary>
    Private Function check_hostnameandipaddress_existsinhosttable(ByVal intdevid As Integer, ByVal strtmphostname As String, ByVal strtmpipaddress As String) As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        cmd = New OleDbCommand("select * from host_table where Dev_ref=" & intdevid & " and host_name='" & escape_sqlquote(strtmphostname) & "' and IPAddress='" & escape_sqlquote(strtmpipaddress) & "'", con)
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            check_hostnameandipaddress_existsinhosttable = True
        Else
            check_hostnameandipaddress_existsinhosttable = False
        End If
        reader.Close()
    End Function
    ''' <summary>
    ''' Looks up the hostname setting in rvblestble, where each device has a column named after it.
    ''' The device's column is found by a case-insensitive name match, and its cell is compared with
    ''' the given host name, also ignoring case.
    ''' </summary>
    Private Function check_hostname_matches(ByVal strhostname As String, ByVal strtmpdevname As String) As Boolean
        Dim ds As New DataTable
        Dim myadapter As OleDbDataAdapter

        myadapter = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        myadapter.Fill(ds)
        Dim myrow As DataRow
        Dim mycol1 As DataColumn
        Dim key As String

        For Each myrow In ds.Rows

            For Each mycol1 In ds.Columns
                key = mycol1.ColumnName

                If StrComp(key, strtmpdevname, CompareMethod.Text) = 0 Then
                    If StrComp(myrow(mycol1), strhostname, CompareMethod.Text) = 0 Then
                        check_hostname_matches = True
                    Else
                        check_hostname_matches = False
                    End If
                    Exit For
                End If

            Next
            ' Only the first hostname row is checked. If there are no rows, or no column matches
            ' the device, the function returns its default of False.
            Exit For
        Next
    End Function

End Module
