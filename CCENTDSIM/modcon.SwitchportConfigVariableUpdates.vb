' Stores command results in a configuration table with one row per configuration variable and one
' column per device, plus a few side tables. Most routines select the rows for a variable name,
' scan the columns for one whose name matches deviceused without regard to case, and run an UPDATE
' on that column, jumping out of the scan after the first hit. Values come from the module's
' shared routvalues array and variable names from a routvbles array, while response carries any
' rejection message back to the caller. The port-security and password checks run before writing
' and end the routine early when they fail. A few helpers turn a device name into its number
' before touching vlan_info, staticroutedet or tbl_passwd_limit.
Imports System.Data.OleDb

Partial Module modcon



    ''' <summary>
    ''' Writes routvalues(0) as the VLAN of every interface in ifacetype_range from index ts2
    ''' through ts3 inclusive. For an entry X the variable is X_vlan. Blank entries are skipped, and
    ''' a blank routvalues(0) skips them all. dtconf is cleared only once, after the loop.
    ''' </summary>
    Private Sub updateconfvariablefor_switchportaccvlannum()
        Dim strport As String
        Dim daconfvariable As OleDbDataAdapter
        Dim cmdconf As OleDbCommand
        Dim dtconf As New DataTable
        Dim vblekey As Integer
        For vblekey = ts2 To ts3
            If ifacetype_range(vblekey) <> "" And routvalues(0) <> "" Then
                strport = ifacetype_range(vblekey) & "_vlan"
                ' Table names cannot be bound as parameters, so rvblestble is concatenated. The
                ' variable name goes through the OLE DB ? placeholder, which binds by position,
                ' not by the @ name, so parameters must be added in placeholder order.
                daconfvariable = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
                daconfvariable.SelectCommand.Parameters.AddWithValue("@Config_Variable", strport)

                daconfvariable.Fill(dtconf)
                For Each r As DataRow In dtconf.Rows
                    For Each col As DataColumn In dtconf.Columns
                        ' StrComp in text mode ignores case differences between deviceused and the
                        ' column name. The column's own spelling is then put into the UPDATE.
                        If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            Dim Cs As String = col.ColumnName
                            cmdconf = New OleDbCommand("UPDATE  " & rvblestble & " SET " & Cs & " = ? where Config_Variable = ? ", con)
                            cmdconf.Parameters.AddWithValue("@value", routvalues(0))
                            cmdconf.Parameters.AddWithValue("@Config_Variable", strport)
                            cmdconf.ExecuteNonQuery()
                            ' Leaves both scans after one update and goes on to the next
                            ' interface, so each interface is written at most once.
                            GoTo multiplerecord
                        End If
                    Next
                Next
            End If
multiplerecord:
        Next

        dtconf.Rows.Clear()
    End Sub
    ''' <summary>
    ''' Walks routvbles from 0 through routlen inclusive, while m tracks which routvalues entry to
    ''' store next. m advances only when an UPDATE runs, so a variable with no matching row or
    ''' device column passes its value on to the next variable. Depending on strcmdtyped, a check
    ''' runs first and may set response and leave before anything is written.
    ''' </summary>
    Private Sub update_otherconfiguredevicetable(ByVal routvbles() As String, ByVal routlen As Integer, strcmdtyped As String)
        Dim daconfvariable As OleDbDataAdapter
        Dim cmdconf As OleDbCommand
        Dim dtconf As New DataTable
        Dim m, i As Integer
        Dim typeiface As String = ""

        For i = 0 To routlen

            ' An empty value at position m skips this variable without any check or write. Because
            ' m does not move, every later variable then sees the same empty value and is skipped
            ' too.
            If routvalues(m) <> "" Then

                If StrComp(strcmdtyped, "switchport access vlan", CompareMethod.Text) = 0 Then

                    Dim dpeno As Integer = 0
                    ' Resolves deviceused to its device number, first by dev_name in rdevtble. If
                    ' that finds nothing, it tries Device_Name in the device table and takes the
                    ' first column. If neither matches, dpeno stays 0 and the VLAN lookup below
                    ' searches ref_dev = 0.
                    cmdconf = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
                    cmdconf.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
                    Dim daconf As OleDbDataReader
                    daconf = cmdconf.ExecuteReader
                    If daconf.HasRows Then
                        daconf.Read()
                        dpeno = daconf(0)

                    Else
                        daconf.Close()
                        cmdconf = New OleDbCommand("select * from " & "device" & " where Device_Name = ?", con)
                        cmdconf.Parameters.AddWithValue("@Device_Name", If(deviceused, ""))
                        daconf = cmdconf.ExecuteReader
                        If daconf.HasRows Then
                            daconf.Read()
                            dpeno = daconf(0)

                        End If
                    End If
                    daconf.Close()
                    ' The VLAN must exist on this device (VLAN 1 always does), or nothing is stored.
                    cmdconf = New OleDbCommand("select * from " & "vlan_info" & " where vlan_num = ? and ref_dev = " & dpeno, con)
                    cmdconf.Parameters.AddWithValue("@vlan_num", routvalues(m))
                    daconf = cmdconf.ExecuteReader
                    ' Only the exact string "1" counts as VLAN 1 here. Any other value needs at
                    ' least one vlan_info row for this device.
                    If daconf.HasRows Or routvalues(m) = "1" Then


                    Else
                        daconf.Read()
                        response = "This Vlan number doesn't exist,so you cant assign this no. to a port"
                        daconf.Close()

                        Exit Sub

                    End If
                    daconf.Close()
                ElseIf StrComp(strcmdtyped, "ip default-gateway", CompareMethod.Text) = 0 Then
                    ' Renames the variable being written. An array passed ByVal still shares its
                    ' elements, so the caller's routvbles also holds default_gateway afterwards.
                    routvbles(i) = "default_gateway"


                ElseIf (strcmdtyped = "switchport port-security maximum") Then
                    ' Port-security settings are accepted only when the interface's _trunk_opmode
                    ' value is access. Otherwise the message names the administrative mode
                    ' returned by functtoret_switchportmode.
                    If condfor_switchportmode() = False Then
                        typeiface = functtoret_switchportmode()
                        response = ifacetype & " is a " & typeiface & ", port security parameters cannot be set"
                        Exit Sub

                    End If
                ElseIf strcmdtyped = "switchport port-security violation" Then
                    If condfor_switchportmode() = False Then
                        typeiface = functtoret_switchportmode()
                        response = ifacetype & " is a " & typeiface & ", port security parameters cannot be set"
                        Exit Sub
                    End If
                ElseIf strcmdtyped = "password" Or strcmdtyped = "enable secret" Or (strcmdtyped = "enable password") Then
                    ' condtocheck_password sets response itself when the value is shorter than the
                    ' device's stored minimum.
                    If condtocheck_password(routvalues(m)) = False Then
                        Exit Sub
                    End If

                End If


                daconfvariable = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
                ' A Nothing entry in routvbles is looked up as an empty name instead of being
                ' passed as a null parameter.
                daconfvariable.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))

                daconfvariable.Fill(dtconf)
                For Each r As DataRow In dtconf.Rows
                    For Each col As DataColumn In dtconf.Columns
                        If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            Dim Cs As String = col.ColumnName
                            cmdconf = New OleDbCommand("UPDATE " & rvblestble & " SET " & Cs & " = ? where Config_Variable = ? ", con)
                            cmdconf.Parameters.AddWithValue("@value", routvalues(m))
                            cmdconf.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                            cmdconf.ExecuteNonQuery()
                            ' Moves to the next value only after a successful write, which keeps
                            ' values lined up with the variables that were actually stored.
                            m = m + 1
                            GoTo multiplerecord
                        End If
                    Next
                Next
multiplerecord:
            End If
        Next

    End Sub
    ''' <summary>
    ''' Reads the device's &lt;ifacetype&gt;_trunk_admode value and rewords it for the error
    ''' message: dynamic desirable becomes dynamic port, trunk becomes trunk port, and any other
    ''' value is returned as stored. With no matching row or column the result stays empty.
    ''' </summary>
    Private Function functtoret_switchportmode() As String

        Dim daconfvariable As OleDbDataAdapter
        Dim dtconf As New DataTable
        Dim typeface As String = ""
        Dim strvble As String
        strvble = ifacetype & "_trunk_admode"

        daconfvariable = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ? ", con)
        daconfvariable.SelectCommand.Parameters.AddWithValue("@Config_Variable", strvble)

        daconfvariable.Fill(dtconf)
        For Each r As DataRow In dtconf.Rows
            For Each col As DataColumn In dtconf.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    typeface = r(col)

                    GoTo cond
                End If
            Next

        Next
cond:
        If typeface = "dynamic desirable" Then
            typeface = "dynamic port"
        ElseIf typeface = "trunk" Then
            typeface = "trunk port"
        End If

        Return typeface

    End Function
    ''' <summary>
    ''' Returns True only when the device's &lt;ifacetype&gt;_trunk_opmode value is access, in any
    ''' letter case. A missing row or column leaves typeface empty and gives False.
    ''' </summary>
    Private Function condfor_switchportmode() As Boolean

        Dim daconfvariable As OleDbDataAdapter
        Dim dtconf As New DataTable
        Dim typeface As String = ""
        Dim strvble As String
        strvble = ifacetype & "_trunk_opmode"

        daconfvariable = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ? ", con)
        daconfvariable.SelectCommand.Parameters.AddWithValue("@Config_Variable", strvble)

        daconfvariable.Fill(dtconf)
        For Each r As DataRow In dtconf.Rows
            For Each col As DataColumn In dtconf.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    typeface = r(col)

                    GoTo cond
                End If
            Next

        Next
cond:
        If UCase(typeface) = "ACCESS" Then
            condfor_switchportmode = True
        Else
            condfor_switchportmode = False
        End If


    End Function
    ''' <summary>
    ''' The stored limit is a minimum length. With a limit of 8, "cisco" (5) is rejected as too
    ''' short, and 8 or more characters pass. No limit row means the password is accepted.
    ''' </summary>
    Private Function condtocheck_password(strtmptext As String) As Boolean
        Dim cmdconf As OleDbCommand
        condtocheck_password = True

        Dim daconf As OleDbDataReader
        Dim passdevno As Integer
        ' The limit row is keyed by the device number found for deviceused, not by the device
        ' name.
        passdevno = functoret_devnumfrom_routdevtable(deviceused)
        cmdconf = New OleDbCommand("select * from " & "tbl_passwd_limit" & " where ref=" & passdevno, con)
        daconf = cmdconf.ExecuteReader
        Dim k As Integer
        If daconf.HasRows Then

            daconf.Read()
            ' The limit comes from the second column of the first matching row. A negative value
            ' turns the length check off, so the password is accepted.
            k = daconf(1)
            If k >= 0 Then
                Dim strlen As Integer
                strlen = Len(strtmptext)
                If strlen < k Then
                    condtocheck_password = False
                    response = "% Password too short – must be at least " & k & " characters. Password configuration failed"
                    daconf.Close()
                    Exit Function
                End If
            End If

        End If
        daconf.Close()
    End Function
    ''' <summary>
    ''' Makes no change despite its name. It returns True when any column of the hostname row,
    ''' including the Config_Variable column itself, holds exactly strmes, so a hostname already
    ''' stored for any device is reported.
    ''' </summary>
    Private Function update_hostname_configurevariable(ByVal strmes As String) As Boolean

        Dim daconfvariable As OleDbDataAdapter
        Dim dtconf As New DataTable

        update_hostname_configurevariable = False

        daconfvariable = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'hostname' ", con)

        daconfvariable.Fill(dtconf)
        For Each r As DataRow In dtconf.Rows
            For Each col As DataColumn In dtconf.Columns
                If r(col) = strmes Then

                    update_hostname_configurevariable = True
                    Exit Function
                End If
            Next

        Next
    End Function
    ''' <summary>
    ''' Sets each listed variable to access for the current device, walking routvbles from routlen
    ''' down to 0. A variable with no row, or a table with no device column, is left untouched.
    ''' </summary>
    Private Sub updateconfvariable_switchportmodeaccess(ByVal routvbles() As String, ByVal routlen As Integer)

        Dim daconfvariable As OleDbDataAdapter
        Dim cmdconf As New OleDbCommand
        Dim dtconf As New DataTable
        Dim i As Integer
        For i = routlen To 0 Step -1

            daconfvariable = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
            daconfvariable.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
            daconfvariable.Fill(dtconf)
            For Each r As DataRow In dtconf.Rows
                For Each col As DataColumn In dtconf.Columns
                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        Dim Cs As String = col.ColumnName

                        cmdconf = New OleDbCommand("UPDATE  " & rvblestble & " SET " & Cs & " = 'access' where Config_Variable = ? ", con)
                        cmdconf.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                        cmdconf.ExecuteNonQuery()
                        GoTo multiplerecord
                    End If

                Next
            Next


multiplerecord:
        Next

    End Sub
    ''' <summary>
    ''' Resets the switchport mode: the interface's _trunk_opmode variable becomes down and its
    ''' _trunk_admode becomes dynamic desirable. Any other listed variable is skipped. Names are
    ''' compared against the current ifacetype, so variables that belong to a different interface
    ''' are not changed.
    ''' </summary>
    Private Sub updateconfvariable_noswitchportmode(ByVal routvbles() As String, ByVal routlen As Integer)

        Dim daconfvariable As OleDbDataAdapter
        Dim cmdconf As OleDbCommand
        Dim dtconf As New DataTable
        Dim i As Integer
        For i = routlen To 0 Step -1

            daconfvariable = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
            daconfvariable.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
            daconfvariable.Fill(dtconf)

            For Each r As DataRow In dtconf.Rows
                For Each col As DataColumn In dtconf.Columns
                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        Dim Cs As String = col.ColumnName
                        If routvbles(i) = ifacetype & "_trunk_opmode" Then

                            cmdconf = New OleDbCommand("UPDATE  " & rvblestble & " SET " & Cs & " = 'down' where Config_Variable = ? ", con)
                            cmdconf.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                            cmdconf.ExecuteNonQuery()
                            GoTo multiplerecord

                        ElseIf routvbles(i) = ifacetype & "_trunk_admode" Then

                            cmdconf = New OleDbCommand("UPDATE  " & rvblestble & " SET " & Cs & " = 'dynamic desirable' where Config_Variable = ? ", con)
                            cmdconf.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                            cmdconf.ExecuteNonQuery()
                            GoTo multiplerecord
                        Else
                            GoTo multiplerecord
                        End If

                    End If

                Next
            Next


multiplerecord:
        Next

    End Sub
    ''' <summary>
    ''' Sets each listed variable to trunk for the current device, walking routvbles from routlen
    ''' down to 0.
    ''' </summary>
    Private Sub updateconfvariable_switchporttrunk(ByVal routvbles() As String, ByVal routlen As Integer)

        Dim daconfvariable As OleDbDataAdapter
        Dim cmdconf As OleDbCommand
        Dim dtconf As New DataTable
        Dim i As Integer
        For i = routlen To 0 Step -1

            daconfvariable = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
            daconfvariable.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
            daconfvariable.Fill(dtconf)

            For Each r As DataRow In dtconf.Rows
                For Each col As DataColumn In dtconf.Columns
                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        Dim Cs As String = col.ColumnName

                        cmdconf = New OleDbCommand("UPDATE  " & rvblestble & " SET " & Cs & " = 'trunk' where Config_Variable = ? ", con)
                        cmdconf.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                        cmdconf.ExecuteNonQuery()
                        GoTo multiplerecord
                    End If

                Next
' The label closes the row loop rather than the variable loop, so the jump only leaves the column
' scan. The same UPDATE then repeats once for every row held in dtconf, writing the same fixed
' value each time.
multiplerecord:
            Next


        Next

    End Sub
    ''' <summary>
    ''' Sets every listed variable to 'unassigned', then deletes the device's static routes unless
    ''' the command was no ip address or a banner command.
    ''' </summary>
    Private Sub update_confvariable_noiprouteandnobanner(ByVal routlen As Integer, ByVal routvbles() As String, ByVal strcmdtyped As String)
        Dim daconfvariable As OleDbDataAdapter
        Dim cmdconf As OleDbCommand
        Dim dtconf As New DataTable
        Dim i As Integer
        Dim typeface As String = ""
        For i = routlen To 0 Step -1


            ' For no ip address, reads the device's FastEthernet1_ip_address value. Unless
            ' dev_used_ind is 1, it then deletes the eth_iplist entries whose sub_ip equals that
            ' value. This sits inside the variable loop, so it runs once per listed variable.
            If StrComp(strcmdtyped, "no ip address", CompareMethod.Text) = 0 Then
                daconfvariable = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
                daconfvariable.Fill(dtconf)
                For Each r As DataRow In dtconf.Rows
                    For Each col As DataColumn In dtconf.Columns
                        If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            typeface = r(col)
                            GoTo cond
                        End If
                    Next

                Next
cond:
                'update eth_iplist table
                If dev_used_ind <> 1 Then
                    cmdconf = New OleDbCommand("DELETE * from eth_iplist where sub_ip = ?", con)
                    cmdconf.Parameters.AddWithValue("@sub_ip", typeface)
                    cmdconf.ExecuteNonQuery()
                End If
            End If

            daconfvariable = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
            daconfvariable.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
            daconfvariable.Fill(dtconf)

            For Each r As DataRow In dtconf.Rows
                For Each col As DataColumn In dtconf.Columns
                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        Dim Cs As String = col.ColumnName

                        cmdconf = New OleDbCommand("UPDATE  " & rvblestble & " SET " & Cs & " = 'unassigned' where Config_Variable = ? ", con)
                        cmdconf.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                        cmdconf.ExecuteNonQuery()
                        GoTo multiplerecord
                    End If

                Next
multiplerecord:
            Next


        Next

        'delete static route entries
        If StrComp(strcmdtyped, "no ip address", CompareMethod.Text) <> 0 And InStr(1, strcmdtyped, "banner", CompareMethod.Text) = 0 Then
            ' banner is matched anywhere in the command text and in any case, so every banner
            ' variant keeps the static routes.
            static_route_remove(deviceused)
        End If

    End Sub
    ''' <summary>
    ''' Deletes every staticroutedet row whose refdev is the number that rdevtble gives for
    ''' deviceused. If no device row matches, the number stays 0 and the delete targets refdev = 0.
    ''' </summary>
    Sub static_route_remove(ByVal dev_use As String)
        Dim deviceno_create As Integer
        Dim cmdconf As OleDbCommand
        Dim daconf As OleDbDataReader
        cmdconf = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmdconf.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        daconf = cmdconf.ExecuteReader
        If daconf.HasRows Then
            daconf.Read()
            deviceno_create = daconf(0)
        End If
        daconf.Close()
        cmdconf = New OleDbCommand("delete from " & "staticroutedet" & " where refdev = " & deviceno_create, con)
        cmdconf.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Sets each listed variable to disable for the current device, walking routvbles from routlen
    ''' down to 0.
    ''' </summary>
    Private Sub update_confvariable_noiproutingandothercommand(ByVal routlen As Integer, ByVal routvbles() As String)


        Dim daconfvariable As OleDbDataAdapter
        Dim cmdconf As OleDbCommand
        Dim dtconf As New DataTable
        Dim i As Integer

        For i = routlen To 0 Step -1

            daconfvariable = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
            daconfvariable.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
            daconfvariable.Fill(dtconf)

            For Each r As DataRow In dtconf.Rows
                For Each col As DataColumn In dtconf.Columns
                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        Dim Cs As String = col.ColumnName
                        cmdconf = New OleDbCommand("UPDATE " & rvblestble & " SET " & Cs & " = 'disable' where Config_Variable = ? ", con)
                        cmdconf.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                        cmdconf.ExecuteNonQuery()
                        GoTo multiplerecord
                    End If

                Next
            Next


multiplerecord:
        Next

    End Sub
    ''' <summary>
    ''' Loads the whole configuration table only to find the device's column, and checks just the
    ''' first row. On a match it passes the column name to setdef_port_security. Otherwise Exit For
    ''' ends the search after that row. An empty table changes nothing.
    ''' </summary>
    Private Sub update_confvariablefor_noswitchportsecurity(ByVal routvbles() As String)

        Dim column1 As String
        Dim daconfvariable As OleDbDataAdapter
        Dim dtconf As New DataTable

        daconfvariable = New OleDbDataAdapter("SELECT * from " & rvblestble & "  ", con)

        daconfvariable.Fill(dtconf)
        For Each r As DataRow In dtconf.Rows
            For Each col As DataColumn In dtconf.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    column1 = col.ColumnName
                    setdef_port_security(routvbles, column1)
                    GoTo multiplerecord
                End If
            Next


            Exit For
        Next
multiplerecord:

    End Sub
    ''' <summary>
    ''' Restores default port-security values for every name in routvbles. Each name is split on
    ''' underscores, and all parts after the first are joined without separators. For example,
    ''' X_sec_max gives secmax and is set to 1, X_sec_violat_mode gives secviolatmode and becomes
    ''' shutdown, and X_security becomes disable. Other names are ignored. A name with no underscore
    ''' has no s(1) and raises an error.
    ''' </summary>
    Private Sub setdef_port_security(ByVal routvbles() As String, ByVal column1 As String)

        Dim s() As String
        Dim strsec As String
        Dim cmdconf As OleDbCommand
        Dim i, j As Integer
        For i = 0 To UBound(routvbles)
            s = Split(routvbles(i), "_", , CompareMethod.Binary)
            strsec = s(1)

            For j = 2 To UBound(s)
                strsec = strsec & s(j)
            Next
            If strsec = "security" Then
                cmdconf = New OleDbCommand("UPDATE " & rvblestble & " SET " & column1 & " = 'disable' where Config_Variable = ? ", con)
                cmdconf.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                cmdconf.ExecuteNonQuery()


            ElseIf strsec = "secmax" Then
                cmdconf = New OleDbCommand("UPDATE " & rvblestble & " SET " & column1 & " = 1 where Config_Variable = ? ", con)
                cmdconf.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                cmdconf.ExecuteNonQuery()

            ElseIf strsec = "secviolatmode" Then
                cmdconf = New OleDbCommand("UPDATE " & rvblestble & " SET " & column1 & " = 'shutdown' where Config_Variable = ? ", con)
                cmdconf.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                cmdconf.ExecuteNonQuery()

            End If

        Next
        ' After the defaults are written, all port_security rows for int_port are removed. A
        ' Nothing int_port is bound as an empty string.
        cmdconf = New OleDbCommand("DELETE * from port_security where port = ?    ", con)
        cmdconf.Parameters.AddWithValue("@port", If(int_port, ""))
        cmdconf.ExecuteNonQuery()

    End Sub

End Module
