' Records the effects of simulated router and switch commands in an OleDb database reached through
' the shared connection con. Most routines find the column of the configuration-variables table
' (rvblestble) whose name matches the current device in deviceused, ignoring case. They then write
' a state such as 'enable', 'up', 'down' or 'trunk' into the row for the relevant Config_Variable.
' The ip cef and ipv6 unicast-routing handlers first check the typed command, then delegate, then
' clear the shared routvalues array. Other routines add a default loopback interface to the
' interface tables, or list Ethernet addresses that share a subnet with a given address.
Imports System.Data
Imports System.Data.OleDb


Partial Module modcon


    ''' <summary>
    ''' Adds a loopback interface for the current device only when it has none whose name starts
    ''' with "loopback". The device's int_index from int_device becomes the ref of every inserted
    ''' row. If no int_device row matches deviceused, devid stays 0 and the rows are written with
    ''' ref 0.
    ''' </summary>
    Private Sub update_confvariablefor_loopbackinterface()
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim devid As Integer


        cmd = New OleDbCommand("SELECT int_index from int_device where dev_name = ?  ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rs = cmd.ExecuteReader()

        If rs.HasRows = True Then
            rs.Read()
            devid = rs.Item(0)
        End If
        rs.Close()

        Dim intname_wildincard As String, intname As String


        ' The trailing % makes the LIKE below match any interface name beginning with "loopback",
        ' such as loopback0 or loopback12.
        intname_wildincard = "loopback" & "%"

        cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name like '" & intname_wildincard & "' ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rs = cmd.ExecuteReader()

        ' Inserts happen only when the device has no loopback interface, so calling this again
        ' after one exists adds nothing.
        If rs.HasRows = False Then
            rs.Read()

            ' The new name joins "loopback" with the shared loopback_int_num, so a value of 0
            ' gives loopback0.
            intname = "loopback" & loopback_int_num


            ' Creates the interface with shutdown, line and protocol all 'up'. The same name and
            ' ref then go into the three tables named by riptbl, osiptbl and eiiptbl with
            ' int_status true, and into IPV_Info.
            cmd = New OleDbCommand("INSERT INTO int_det (int_name,shutdown,line,prot,ref) VALUES ('" & intname & "','up','up','up', '" & devid & "')", con)
            cmd.ExecuteNonQuery()




            cmd = New OleDbCommand("INSERT INTO " & riptbl & " (int_name,int_status,ref) VALUES ('" & intname & "',true, '" & devid & "')", con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand("INSERT INTO " & osiptbl & " (int_name,int_status,ref) VALUES ('" & intname & "',true, '" & devid & "')", con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand("INSERT INTO " & eiiptbl & " (int_name,int_status,ref) VALUES ('" & intname & "',true, '" & devid & "')", con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand("insert into IPV_Info(int_name,ref) values ('" & intname & "'," & devid & ")", con)
            cmd.ExecuteNonQuery()

        End If
        rs.Close()

    End Sub

    ''' <summary>
    ''' For each configuration variable in routvbles, from index routlen down to 0, sets the current
    ''' device's column to 'enable'. The fetched rows only gate the update: the first row is scanned
    ''' for a column whose name equals deviceused ignoring case, and that column name is written
    ''' into the UPDATE. Example: routlen 1, deviceused "R1" and a column "r1" update r1 for
    ''' routvbles(1) and then for routvbles(0). dtableRVbles is not cleared between passes, so once
    ''' any row has loaded, later passes still find a row and run their update.
    ''' </summary>
    Private Sub update_confvariable_loginandothercommand(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String)

        Dim dtableRVbles As New DataTable
        Dim adpt As OleDbDataAdapter
        Dim cmd As OleDbCommand

        For q As Integer = routlen To 0 Step -1

            adpt = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
            adpt.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(q), ""))
            adpt.Fill(dtableRVbles)
            For Each row As DataRow In dtableRVbles.Rows

                For Each column As DataColumn In dtableRVbles.Columns

                    If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                        Dim intname As String
                        intname = column.ColumnName
                        cmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & intname & " = 'enable' where Config_Variable = ? ", con)
                        cmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(q), ""))
                        cmd.ExecuteNonQuery()
                        Exit For
                    End If

                Next
                ' Stops after the first row. One UPDATE per variable is enough because the WHERE
                ' clause selects the variable, not the row that was scanned.
                Exit For
            Next

        Next

    End Sub

    ''' <summary>
    ''' Same scan as update_confvariable_loginandothercommand, but the device column is set to 'up'
    ''' for each variable from routvbles(routlen) down to routvbles(0).
    ''' </summary>
    Private Sub update_confvariablefor_noshutdown(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String)
        Dim dtableRVbles As New DataTable
        Dim adpt As OleDbDataAdapter
        Dim cmd As OleDbCommand

        For q As Integer = routlen To 0 Step -1

            adpt = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
            adpt.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(q), ""))
            adpt.Fill(dtableRVbles)
            For Each row As DataRow In dtableRVbles.Rows

                For Each column As DataColumn In dtableRVbles.Columns

                    If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                        Dim intname As String
                        intname = column.ColumnName
                        cmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & intname & " = 'up' where Config_Variable = ? ", con)
                        cmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(q), ""))
                        cmd.ExecuteNonQuery()
                        Exit For
                    End If

                Next
                Exit For
            Next

        Next
    End Sub


    ''' <summary>
    ''' Counterpart of update_confvariablefor_noshutdown that writes 'down' instead of 'up' into the
    ''' device column for each listed variable.
    ''' </summary>
    Private Sub update_confvariablefor_shutdown(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String)
        Dim dtableRVbles As New DataTable
        Dim adpt As OleDbDataAdapter
        Dim cmd As OleDbCommand

        For q As Integer = routlen To 0 Step -1

            adpt = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
            adpt.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(q), ""))
            adpt.Fill(dtableRVbles)
            For Each row As DataRow In dtableRVbles.Rows

                For Each column As DataColumn In dtableRVbles.Columns

                    If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                        Dim intname As String
                        intname = column.ColumnName
                        cmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & intname & " = 'down' where Config_Variable = ? ", con)
                        cmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(q), ""))
                        cmd.ExecuteNonQuery()
                        Exit For
                    End If

                Next
                Exit For
            Next

        Next
    End Sub


    ''' <summary>
    ''' Runs only for the command "no ip address", in any letter case, typed while ifacetype is
    ''' "loopback". It sets the device column of the loopback_int row to 'disable'.
    ''' </summary>
    Private Sub update_confvariablefor_noipaddressforloopbackinterface(ByVal strCmdTyped As String, ByVal routlen As Integer)
        Dim dtableRVbles As New DataTable
        Dim adpt As OleDbDataAdapter
        Dim cmd As OleDbCommand

        If StrComp(strCmdTyped, "no ip address", vbTextCompare) = 0 And ifacetype = "loopback" Then

            ' Each pass repeats the same query and update on loopback_int, so routlen only sets
            ' how many times the same value is written. With routlen below 0, nothing runs.
            For q As Integer = routlen To 0 Step -1

                adpt = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'loopback_int' ", con)
                adpt.Fill(dtableRVbles)

                For Each row As DataRow In dtableRVbles.Rows
                    For Each column As DataColumn In dtableRVbles.Columns

                        If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                            Dim intname As String
                            intname = column.ColumnName
                            cmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & intname & " = 'disable' where Config_Variable = 'loopback_int' ", con)
                            cmd.ExecuteNonQuery()
                            Exit For
                        End If

                    Next
                    Exit For
                Next

            Next

        End If
    End Sub

    ''' <summary>
    ''' Handles "ipv6 unicast-routing" in any letter case. It marks unicast_routing enabled for the
    ''' device, then blanks every element of the module-level routvalues array, not the routvbles
    ''' argument.
    ''' </summary>
    Private Sub update_confvariableforipv6unicasting(strCmdTyped As String, routvbles() As String)

        If StrComp(strCmdTyped, "ipv6 unicast-routing", vbTextCompare) = 0 Then
            updateipv6_routing()

            For q As Integer = 0 To UBound(routvalues) Step 1
                routvalues(q) = ""
            Next

        End If

    End Sub

    ''' <summary>
    ''' Handles "ip cef" in any letter case. It marks ip_cef enabled for the device through
    ''' update_ipcef, then blanks every element of the module-level routvalues array.
    ''' </summary>
    Private Sub update_confvariablefor_ipcefcommand(strCmdTyped As String, routvbles() As String)
        If StrComp(strCmdTyped, "ip cef", vbTextCompare) = 0 Then
            update_ipcef()
            For q As Integer = 0 To UBound(routvalues) Step 1
                routvalues(q) = ""
            Next

        End If

    End Sub

    ''' <summary>
    ''' Loads the whole variables table and uses its first row only to find the column named after
    ''' deviceused. The UPDATE then sets that column to 'enable' in the ip_cef row. If the table has
    ''' no rows, or no column matches, nothing is written.
    ''' </summary>
    Private Sub update_ipcef()
        Dim dtableRVbles As New DataTable
        Dim adpt As OleDbDataAdapter
        Dim cmd As OleDbCommand
        Dim intname_str As String

        intname_str = ""
        adpt = New OleDbDataAdapter("SELECT * from " & rvblestble & " ", con)
        adpt.Fill(dtableRVbles)
        For Each row As DataRow In dtableRVbles.Rows

            For Each column As DataColumn In dtableRVbles.Columns

                If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                    Dim intname As String
                    intname = column.ColumnName

                    cmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & intname & " = 'enable' where Config_Variable = 'ip_cef' ", con)
                    cmd.ExecuteNonQuery()
                    Exit For
                End If

            Next
            Exit For
        Next

    End Sub

    ''' <summary>
    ''' Same approach as update_ipcef, but the target is the unicast_routing row instead of ip_cef.
    ''' </summary>
    Private Sub updateipv6_routing()
        Dim dtableRVbles As New DataTable
        Dim adpt As OleDbDataAdapter
        Dim cmd As OleDbCommand
        Dim intname_str As String

        intname_str = ""
        adpt = New OleDbDataAdapter("SELECT * from " & rvblestble & " ", con)
        adpt.Fill(dtableRVbles)
        For Each row As DataRow In dtableRVbles.Rows

            For Each column As DataColumn In dtableRVbles.Columns

                If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                    Dim intname As String
                    intname = column.ColumnName

                    cmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & intname & " = 'enable' where Config_Variable = 'unicast_routing' ", con)
                    cmd.ExecuteNonQuery()
                    Exit For
                End If

            Next
            Exit For
        Next

    End Sub


    ''' <summary>
    ''' On the "disconnect" command, walks the variables from routvbles(routlen) down to
    ''' routvbles(0). For each one, it looks in the first fetched row for the first column whose
    ''' value equals strmes1 and sets that column to 'nill' in that variable's row. Unlike the other
    ''' routines, the column is chosen by its stored value, not by the device name.
    ''' </summary>
    Private Sub update_confvariablefordisconnectcommand(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String, ByVal strmes1 As String)
        Dim dtableRVbles As New DataTable
        Dim adpt As OleDbDataAdapter
        Dim cmd As OleDbCommand

        If StrComp(strCmdTyped, "disconnect", vbTextCompare) = 0 Then
            For q As Integer = routlen To 0 Step -1

                adpt = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
                adpt.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(q), ""))
                ' Clearing before each fill keeps only the current variable's rows, so a matching
                ' value found belongs to routvbles(q).
                dtableRVbles.Clear()
                adpt.Fill(dtableRVbles)

                For Each row As DataRow In dtableRVbles.Rows
                    For Each column As DataColumn In dtableRVbles.Columns

                        If row.Item(column) = strmes1 Then
                            Dim intname As String
                            intname = column.ColumnName
                            cmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & intname & " = 'nill' where Config_Variable = ? ", con)
                            cmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(q), ""))
                            cmd.ExecuteNonQuery()
                            Exit For
                        End If

                    Next
                    Exit For
                Next

            Next

        End If



    End Sub


    ''' <summary>
    ''' Records in eth_iplist each Ethernet interface address of device number 1 that lies in the
    ''' same subnet as ip_add. Both addresses and masks must be dotted quads with four parts; with
    ''' fewer parts, the octet index up to 3 goes out of range.
    ''' </summary>
    Public Sub ip_swpc_populate(ByVal ip_add As String, ByVal mask_add As String)

        Dim cmd As OleDbCommand
        Dim devno As Integer
        Dim ipadd1, maskadd1 As String
        Dim compair_master1 As String
        Dim localarray1(), localarray2() As String
        Dim rs, rs2 As OleDbDataReader
        Dim dev_name As String
        Dim int_name As String
        Dim compair_array() As String = Split(ip_add, ".")
        Dim compair_array2() As String = Split(mask_add, ".")
        Dim compair_master2 As String = compair_array(0) And compair_array2(0)
        Dim i As Integer

        For i = 1 To 3
            compair_master2 = compair_master2 & "." & (compair_array(i) And compair_array2(i))
        Next


        ' Reads every interface of every device in rdevtble joined to riptbl on dev_no = ref. The
        ' columns come back as device name, ip, mask and interface name, in the order that the
        ' rs(0) to rs(3) reads depend on.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[mask],[" & riptbl & "].[int_name] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        rs = cmd.ExecuteReader()

        While rs.Read()
            dev_name = rs(0)
            int_name = rs(3)
            ' Looks up the device's number in the first column of the device table. If the name is
            ' not found, devno keeps the value from the previous interface, or 0 on the first one.
            cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
            cmd.Parameters.AddWithValue("@Device_Name", If(dev_name, ""))
            rs2 = cmd.ExecuteReader()

            If rs2.HasRows = True Then
                rs2.Read()
                devno = rs2.Item(0)

            End If
            rs2.Close()


            ' Only interfaces of device number 1 whose names contain "ethernet", in any letter
            ' case, are compared.
            If devno = 1 And (InStr(1, int_name, "ethernet", vbTextCompare) <> 0 Or (InStr(1, int_name, "fastethernet", vbTextCompare) <> 0)) Then
                ipadd1 = rs(1)
                maskadd1 = rs(2)


                ' Skips interfaces whose ip holds one of the placeholders UA, Unassigned or NA,
                ' which have no octets to split.
                If StrComp(ipadd1, "UA", vbTextCompare) <> 0 And StrComp(ipadd1, "Unassigned", vbTextCompare) <> 0 And StrComp(ipadd1, "NA", vbTextCompare) <> 0 Then

                    localarray1 = Split(ipadd1, ".")
                    localarray2 = Split(maskadd1, ".")

                    compair_master1 = localarray1(0) And localarray2(0)

                    For i = 1 To 3
                        compair_master1 = compair_master1 & "." & (localarray1(i) And localarray2(i))
                    Next


                    If StrComp(compair_master2, compair_master1, vbTextCompare) = 0 Then
                        cmd = New OleDbCommand("INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)", con)
                        cmd.Parameters.AddWithValue("@master_ip", If(ipadd1, ""))
                        cmd.Parameters.AddWithValue("@sub_ip", If(ip_add, ""))
                        cmd.ExecuteNonQuery()
                    End If

                End If

            End If
        End While
        rs.Close()

    End Sub

    ''' <summary>
    ''' For each entry of ifacetype_range from index ts2 to ts3, when the command is "switchport
    ''' mode trunk", sets the device column to 'trunk' in the row named after the entry plus
    ''' "_trunk_admode". Empty entries are skipped, and if ts2 exceeds ts3 the loop does not run.
    ''' </summary>
    Private Sub update_confvariable_trunkadmode(strcmdtyped As String)

        Dim dtableRVbles As New DataTable
        Dim adpt As OleDbDataAdapter
        Dim cmd As OleDbCommand

        For n = ts2 To ts3
            If ifacetype_range(n) <> "" And StrComp(strcmdtyped, "switchport mode trunk", vbTextCompare) = 0 Then
                Dim intname As String
                intname = ifacetype_range(n) & "_trunk_admode"

                adpt = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
                adpt.SelectCommand.Parameters.AddWithValue("@Config_Variable", intname)
                ' dtableRVbles is not cleared between entries, so the first row scanned can come
                ' from an earlier entry. The WHERE clause of the UPDATE still targets the current
                ' variable.
                adpt.Fill(dtableRVbles)

                For Each row As DataRow In dtableRVbles.Rows
                    For Each column As DataColumn In dtableRVbles.Columns

                        If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                            Dim intname2 As String
                            intname2 = column.ColumnName

                            cmd = New OleDbCommand("UPDATE  " & rvblestble & " SET " & intname2 & " = 'trunk' where Config_Variable = ? ", con)
                            cmd.Parameters.AddWithValue("@Config_Variable", intname)
                            cmd.ExecuteNonQuery()
                            Exit For
                        End If

                    Next
                    Exit For
                Next

            End If

        Next

    End Sub

    ''' <summary>
    ''' Same as update_confvariable_trunkadmode, but for the _trunk_opmode variables, which are also
    ''' set to 'trunk' on "switchport mode trunk".
    ''' </summary>
    Private Sub update_confvariable_trunkopmode(strCmdtyped As String)
        Dim dtableRVbles As New DataTable
        Dim adpt As OleDbDataAdapter
        Dim cmd As OleDbCommand


        For u = ts2 To ts3
            If ifacetype_range(u) <> "" And StrComp(strCmdtyped, "switchport mode trunk", vbTextCompare) = 0 Then
                Dim intname As String
                intname = ifacetype_range(u) & "_trunk_opmode"

                adpt = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
                adpt.SelectCommand.Parameters.AddWithValue("@Config_Variable", intname)
                adpt.Fill(dtableRVbles)

                For Each row As DataRow In dtableRVbles.Rows
                    For Each column As DataColumn In dtableRVbles.Columns

                        If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                            Dim intname2 As String
                            intname2 = column.ColumnName
                            cmd = New OleDbCommand("UPDATE  " & rvblestble & " SET " & intname2 & " = 'trunk' where Config_Variable = ? ", con)
                            cmd.Parameters.AddWithValue("@Config_Variable", intname)
                            cmd.ExecuteNonQuery()
                            Exit For
                        End If

                    Next
                    Exit For
                Next

            End If

        Next

    End Sub

End Module
