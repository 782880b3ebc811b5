' Produces the text the simulator shows for device commands and saves running configurations as
' startup configurations. The version routines write fixed listings into the shared buffer1. The
' configuration builders read per-device values from the table named by rvblestble, where each row
' is one Config_Variable and each device has its own column. Every lookup fills a DataTable for
' one variable, then takes the value from the column whose name matches the device name, ignoring
' case. The current device comes from the shared deviceused, and device_cat picks the router or
' switch path. Saved text goes back through a parameterized UPDATE to the startup-config row on
' the shared connection con.
Imports System.Math
Imports System.Data.OleDb
Imports System.Data.Sql
Imports System.Security.Cryptography
Imports System.IO

Partial Module modcon

    ''' <summary>
    ''' Puts a fixed switch version listing into buffer1 and reads nothing from the database. Any
    ''' earlier buffer1 content is replaced, not appended to, and the text ends with a line break.
    ''' </summary>
    Private Sub disp_switch_versdet()
        Dim temped As String
        temped = "Cisco Internetwork Operating System Software" + vbCrLf +
                  "IOS (tm) C2960S-24PS-L Software (C2960S-I6Q4L2-M) , Version 12.2, RELEASE SOFTWARE" + vbCrLf +
                  "Copyright (c) 2004-2007 by Cisco System Inc." + vbCrLf +
                  "ROM: Bootstrap program is C2960S-24PS-L boot loader" + vbCrLf +
                  "Switch uptime is 2 minutes" + vbCrLf +
                  "System image file is " + Chr(34) + "flash:C2960S-24PS-L.bin" + Chr(34) + vbCrLf +
                  "Cisco WS-C2960S-24 (RC32300) processor (revision L0) woth 20957K bytes of memory." + vbCrLf +
                  "Last reset from system-reset" + vbCrLf +
                  "12 FastEthernet/IEEE 802.3 interface(s)" + vbCrLf +
                  "32K bytes of non-volatile configuration memory." + vbCrLf +
                  "Base ethernet MAC Address: 00:0A:42:C1:8A:3D" + vbCrLf +
                  "Model number: WS-C2960S-24PS-L-12" + vbCrLf +
                  "Configuration register is 0xF"
        buffer1 = temped & vbCrLf

    End Sub

    ''' <summary>
    ''' Router counterpart of disp_switch_versdet: it replaces buffer1 with a fixed listing that
    ''' ends in a line break.
    ''' </summary>
    Private Sub disp_router_versdet()
        Dim temped As String = ""

        temped = "Krang Operating System Software" & vbCrLf &
"C2621XM Software (C2621XM-NY-M), Version 12.4(5)T1,  RELEASE SOFTWARE (fc1)" & vbCrLf &
"Image text-base: 0x80008088, data-base: 0x805BBB68" & vbCrLf &
"ROM: System Bootstrap, Version 12.4(5)T, RELEASE SOFTWARE (fc1)" & vbCrLf &
"Router uptime is 2 minutes" & vbCrLf &
"System returned to ROM by power-on " & Chr(34) & vbCrLf &
"System image file is flash:c2621XM.bin" & vbCrLf &
"2621XM processor (revision 0x301) with 12288K/4096K bytes of memory" & vbCrLf &
"Processor board ID JAD03369779 (3521546043), with hardware revision 0000" & vbCrLf &
"M860 processor: part number 0, mask 32" & vbCrLf &
"Bridging software." & vbCrLf &
"X.25 software, Version 3.0.0." & vbCrLf &
"Basic Rate ISDN software, Version 1.1." & vbCrLf &
"1 Ethernet/IEEE 802.3 interface(s)" & vbCrLf &
"1 Serial(sync/async) network interface(s)" & vbCrLf &
"1 ISDN Basic Rate interface(s)" & vbCrLf &
"32K bytes of non-volatile configuration memory." & vbCrLf &
"4096K bytes of processor board System flash (Read/Write)" & vbCrLf &
"Configuration register is 0xF"

        buffer1 = temped & vbCrLf

    End Sub
    ''' <summary>
    ''' Copies the current device's generated running configuration into its startup-config cell.
    ''' Values other than "Router" or "Switch" in device_cat write nothing.
    ''' </summary>
    Private Sub fncopy()
        Dim cmd As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim runcon As String
        Dim incon As String = ""
        Dim outcon As String = ""
        Dim con34 As String = ""
        Dim rstr23 As String = ""
        Dim rstr24 As String = ""
        Dim rstr25 As String = ""
        Dim con4 As String = ""
        Dim dttbl34 As New DataTable

        Dim routprmodtype As String = fetchdevplatform(deviceused)
        Dim rdevno As Integer = functoret_devnumfrom_routdevtable(deviceused)


        If device_cat = "Router" Then

            runcon = fetch_router_runningconfigdetails()

            ' The startup-config row is loaded only to check that a column named after deviceused
            ' exists. If no column matches, no UPDATE is issued.
            da = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = " & "'startup-config' ", con)
            da.Fill(dttbl34)

            For Each dr As DataRow In dttbl34.Rows
                For Each dc As DataColumn In dttbl34.Columns
                    ' Example: with deviceused "R1" and a column named "r1", StrComp in Text mode
                    ' returns 0 and the update runs. Exit For leaves only the column loop, so each
                    ' startup-config row returned triggers its own update.
                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        cmd = New OleDbCommand("UPDATE " + rvblestble + " SET " + deviceused & " = ?" &
                                               " where Config_Variable = '" & "startup-config' ", con)
                        ' LongVarWChar sends the whole configuration as one long Unicode
                        ' parameter, so multi-line text is not split or quoted into the SQL.
                        cmd.Parameters.Add("?", OleDbType.LongVarWChar).Value = runcon
                        cmd.ExecuteNonQuery()

                        Exit For
                    End If
                Next

            Next
        ElseIf device_cat = "Switch" Then

            ' fetch_runningconfdet reads deviceused itself, so it builds the text for the same
            ' device whose column is updated below.
            rstr23 = fetch_runningconfdet()

            da = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = " & "'startup-config' ", con)
            da.Fill(dttbl34)

            For Each dr As DataRow In dttbl34.Rows
                For Each dc As DataColumn In dttbl34.Columns
                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        cmd = New OleDbCommand("UPDATE " + rvblestble + " SET " + deviceused & " = ?" &
                                               " where Config_Variable = '" & "startup-config' ", con)
                        cmd.Parameters.Add("?", OleDbType.LongVarWChar).Value = rstr23
                        cmd.ExecuteNonQuery()

                        Exit For
                    End If
                Next

            Next

        End If



    End Sub

    ''' <summary>
    ''' Assembles a router running configuration as one CrLf-separated string: a fixed header with
    ''' hostname, enable lines, the interface text, banner, line sections, then routing and AAA
    ''' sections. The hostname comes from the shared device, while all lookups use deviceused.
    ''' </summary>
    Private Function fetch_router_runningconfigdetails() As String
        Dim tempstr As String = ""

        Dim rsrtloopip As String = ""
        Dim rsbannerdet As String
        Dim rsenpassw As String
        rsrtloopip = functoret_ipintdet()


        rsbannerdet = fetch_bannerdet()


        ' A banner is emitted only when it is neither empty nor "Unassigned". For example,
        ' "Welcome" becomes "banner motd # Welcome #"; otherwise an empty line is left in its
        ' place.
        If (rsbannerdet <> "") And (rsbannerdet <> "Unassigned") Then
            rsbannerdet = "banner motd # " & rsbannerdet & " #"

        Else
            rsbannerdet = ""
        End If
        ' Returns zero, one or two enable lines, already joined with CrLf.
        rsenpassw = fetchenandsecretpass()

        tempstr = "Building configuration..." & vbCrLf &
                 "Current configuration:" & vbCrLf &
                 "!" & vbCrLf &
                 " Version 12.0" & vbCrLf &
                 "service timestamps debug uptime" & vbCrLf &
                 "service timestamps log uptime" & vbCrLf &
                 "no service password-encryption" & vbCrLf &
                 "!" & vbCrLf &
                 "hostname " & device & vbCrLf &
                 "!" & vbCrLf &
                 rsenpassw & vbCrLf &
                 "!" & vbCrLf &
                 "ip subnet - zero" & vbCrLf &
                 "!" & vbCrLf &
                 "!" & vbCrLf &
                 rsrtloopip
        tempstr = tempstr + vbCrLf & "no ip directed-broadcast" & vbCrLf &
                  "no fair - queue" & vbCrLf &
                  "!" & vbCrLf &
                  "!"
        ' The line and protocol sections appended below come after this "End" line in the final
        ' text.
        tempstr = tempstr & vbCrLf & "ip classless" & vbCrLf &
"no ip http server" & vbCrLf &
"!" & vbCrLf &
rsbannerdet & vbCrLf &
"!" & vbCrLf &
"no scheduler allocate" & vbCrLf &
"End"

        Dim rsconspass As String
        Dim rsauxpass As String
        Dim rsvtypasss As String
        ' Each password fetch uses "nill" to mean no password is set.
        rsconspass = fetchlineconsolpass()

        rsauxpass = fetchauxpass()

        rsvtypasss = fetchvtypass()

        ' With a password set, the section gets Password and login lines. When the device's
        ' encryption flag is on, the stored password is first replaced by Encrypt's Base64 output.
        ' Without a password, only the "line cons 0" header is written.
        If rsconspass <> "nill" Then
            ' The flag is queried from the database again for each of the three line types.
            If check_passwordencryption_enabled() Then
                rsconspass = Encrypt(rsconspass)
            End If
            tempstr = tempstr + vbCrLf & "line cons 0" & vbCrLf &
                      "Password " & rsconspass & vbCrLf &
"login"
        Else
            tempstr = tempstr + vbCrLf & "line cons 0"

        End If

        If rsauxpass <> "nill" Then
            If check_passwordencryption_enabled() Then
                rsauxpass = Encrypt(rsauxpass)
            End If
            tempstr = tempstr + vbCrLf & "line aux 0" & vbCrLf &
                      "Password " & rsauxpass & vbCrLf &
"login"
        Else
            tempstr = tempstr + vbCrLf & "line aux 0"

        End If


        If rsvtypasss <> "nill" Then
            If check_passwordencryption_enabled() Then
                rsvtypasss = Encrypt(rsvtypasss)
            End If
            tempstr = tempstr + vbCrLf & "line vty 0 4 " & vbCrLf &
                      "Password " & rsvtypasss & vbCrLf &
"login"
        Else
            tempstr = tempstr + vbCrLf & "line vty 0 4"

        End If


        ' Protocol and AAA sections are appended in fixed order. Each is preceded by a line break,
        ' even when the returned text is empty.
        tempstr = tempstr + vbCrLf & functoret_ripprotdet()

        tempstr = tempstr + vbCrLf & functoret_eigrpprotdet()

        tempstr = tempstr + vbCrLf & functoret_ospfprotdet()

        tempstr = tempstr + vbCrLf & functoret_AAAdet()


        fetch_router_runningconfigdetails = tempstr

    End Function

    ''' <summary>
    ''' Reads the password-encryption flag for deviceused. It uses the device number from
    ''' functoret_devnumfrom_routdevtable as ref in tbl_passwd_limit and takes the first column of
    ''' the first row as a Boolean.
    ''' </summary>
    Private Function check_passwordencryption_enabled() As Boolean

        Dim rspassenc As Boolean
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        check_passwordencryption_enabled = False

        Dim rploopback As Integer
        rploopback = functoret_devnumfrom_routdevtable(deviceused)

        cmd = New OleDbCommand("select * from tbl_passwd_limit where ref=" & rploopback, con)

        dr = cmd.ExecuteReader

        ' With no matching row, rspassenc keeps its default False, so the result is False.
        If dr.HasRows = True Then
            dr.Read()

            rspassenc = dr.Item(0)
        End If
        ' The reader is closed before returning so the shared connection is free for the next
        ' command.
        dr.Close()

        If rspassenc = True Then
            check_passwordencryption_enabled = True
        Else
            check_passwordencryption_enabled = False
        End If
    End Function

    ''' <summary>
    ''' Builds the enable lines for deviceused from the enable_password and secret_password rows.
    ''' For example, with both set the result is "enable secret &lt;Base64&gt;" CrLf "enable
    ''' password &lt;plain&gt;". With both "nill" the result is an empty string.
    ''' </summary>
    Private Function fetchenandsecretpass() As String
        Dim da As OleDbDataAdapter
        Dim rsedpass As String = ""
        Dim rskolget As String = ""
        Dim rsfetch_device_usedindex As Integer = 0

        Dim rssecpass As String = ""

        Dim dttabl27 As New DataTable ' Data Table
        Dim colcon1 As String = ""


        da = New OleDbDataAdapter("select * from " & rvblestble & " where " & "Config_Variable = '" & "enable_password' ", con)
        da.Fill(dttabl27)

        ' Only the first returned row is examined because of the outer Exit For. If no column
        ' matches, rsedpass stays empty, which is not "nill".
        For Each dr As DataRow In dttabl27.Rows
            For Each dc As DataColumn In dttabl27.Columns

                rskolget = dc.ColumnName

                If StrComp(rskolget, deviceused, CompareMethod.Text) = 0 Then

                    rsedpass = dr(dc)
                    Exit For
                End If

            Next
            Exit For
        Next

        ' Rows are cleared so the next Fill does not add to the enable_password row. The column
        ' set is the same for both queries.
        dttabl27.Rows.Clear()

        da = New OleDbDataAdapter("select * from " & rvblestble & " where " & "Config_Variable = '" & "secret_password' ", con)
        da.Fill(dttabl27)

        For Each dr As DataRow In dttabl27.Rows
            For Each dc As DataColumn In dttabl27.Columns

                rskolget = dc.ColumnName

                If StrComp(rskolget, deviceused, CompareMethod.Text) = 0 Then

                    rssecpass = dr(dc)
                    Exit For
                End If

            Next
            Exit For
        Next

        ' The secret is always passed through Encrypt, whatever the device's encryption flag,
        ' while the enable password is written as stored.
        If rssecpass <> "nill" Then

            rssecpass = Encrypt(rssecpass)
            colcon1 = "enable secret " + rssecpass

        End If

        If rsedpass <> "nill" Then
            If colcon1 <> "" Then
                colcon1 = colcon1 & vbCrLf & "enable password " + rsedpass
            Else
                colcon1 = "enable password " + rsedpass
            End If
        End If

        fetchenandsecretpass = colcon1
    End Function

    ''' <summary>
    ''' Encrypts text with AES and returns it as Base64. The text is converted to UTF-16 bytes. One
    ''' Rfc2898DeriveBytes instance supplies the 32-byte key and then the next 16 bytes as the IV.
    ''' Because the passphrase, salt and IV are fixed, the same input always gives the same output.
    ''' </summary>
    Private Function Encrypt(ByVal clearText As String) As String

        Dim EncryptionKey As String = "ENCRYPTION_KEY_PLACEHOLDER"

        Dim clearBytes As Byte()
        clearBytes = System.Text.Encoding.Unicode.GetBytes(clearText)

        Using encryptor As Aes = Aes.Create()
            ' The key and IV depend on calling GetBytes in this order on the same instance.
            ' Swapping the calls or creating a new instance between them changes every output.
            Dim rfc2898 As New Rfc2898DeriveBytes(EncryptionKey, New Byte() {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0})
            encryptor.Key = rfc2898.GetBytes(32)

            encryptor.IV = rfc2898.GetBytes(16)

            Using ms As New MemoryStream()
                Using cs As New CryptoStream(ms, encryptor.CreateEncryptor(), CryptoStreamMode.Write)
                    ' Encrypt the data.
                    cs.Write(clearBytes, 0, clearBytes.Length)
                    ' Closing the CryptoStream writes the final padded block into ms. ToArray
                    ' still works on the closed MemoryStream. Example: a 5-character password is
                    ' 10 bytes, which pads to one 16-byte block and gives 24 Base64 characters.
                    cs.Close()
                End Using
                clearText = Convert.ToBase64String(ms.ToArray())
            End Using
        End Using
        Return clearText

    End Function

    ''' <summary>
    ''' Returns the banner value stored for deviceused, or an empty string when there is no banner
    ''' row or no matching column. Only the first row is read.
    ''' </summary>
    Private Function fetch_bannerdet() As String
        Dim da As OleDbDataAdapter
        Dim dttabl28 As New DataTable ' Data Table
        Dim colget As String

        Dim colcon1 As String = ""

        da = New OleDbDataAdapter("select * from " & rvblestble & " where " & "Config_Variable = '" & "banner' ", con)
        da.Fill(dttabl28)

        For Each dr As DataRow In dttabl28.Rows
            For Each dc As DataColumn In dttabl28.Columns
                colget = dc.ColumnName

                If StrComp(colget, deviceused, CompareMethod.Text) = 0 Then

                    colcon1 = dr(dc)
                    Exit For
                End If

            Next
            Exit For
        Next
        dttabl28.Rows.Clear()


        fetch_bannerdet = colcon1
    End Function

    ''' <summary>
    ''' Regenerates and saves the startup-config for every device listed in rdevtble, not just the
    ''' current one. Routers get a short block per interface built here. Switches reuse
    ''' fetch_runningconfdet, with deviceused temporarily set to that device.
    ''' </summary>
    Public Sub fetch_runningconfigdetails()

        Dim cmd As OleDbCommand
        Dim cmd1 As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim dr As OleDbDataReader
        Dim drint As OleDbDataReader
        Dim dr1 As OleDbDataReader
        Dim rs234 As String
        Dim rsintip, rsipintmar As String
        Dim rs2459 As String = ""
        Dim ripintmar As String = ""
        Dim dtatbl05 As New DataTable
        Dim lookup345tstr As String = ""
        Dim intserialconfig As String = ""
        Dim rs56str As String = ""
        Dim rs45str As String = ""
        Dim rs1345str As String = ""
        Dim rsdev_cat As String = ""

        cmd = New OleDbCommand("select * from " & rdevtble, con)
        dr = cmd.ExecuteReader
        While dr.Read()
            ' The first two columns of the device table supply the device number and name. The
            ' number is used as ref in the IPV_Info lookup.
            Dim rsd1 As Integer = dr(0)
            Dim rsdname As String = dr(1)

            Dim rsfetch_device_usedindex As Integer

            rsfetch_device_usedindex = fetch_device_usedindex(rsdname)

            ' 1 means router and 2 means switch. fetch_device_usedindex returns 0 when the device
            ' has no row. Any value other than 1 or 2 leaves rsdev_cat empty, so nothing is saved
            ' for that device.
            If rsfetch_device_usedindex = 1 Then
                rsdev_cat = "Router"
            ElseIf rsfetch_device_usedindex = 2 Then
                rsdev_cat = "Switch"
            Else
                rsdev_cat = ""
            End If

            ' Restarted for each device so one device's interface blocks never carry over into
            ' another's.
            Dim rsrunmemconf As String = "Current Configuration: 500 bytes" & vbCrLf &
                                       "version 12.0" & vbCrLf &
                                       "service timestamps debug uptime" & vbCrLf &
                                       "service timestamps log uptime" & vbCrLf &
                                       "no service password-encryption" & vbCrLf &
                                       "!"

            If rsdev_cat = "Router" Then

                Dim rshostname As String = ""
                Dim dthostname As New DataTable
                ' The hostname comes from the first hostname row, in the column named after this
                ' device, and stays empty when no column matches.
                da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
                da.Fill(dthostname)
                For Each dc As DataColumn In dthostname.Columns
                    If StrComp(dc.ColumnName, rsdname, CompareMethod.Text) = 0 Then rshostname = dthostname.Rows(0)(dc)
                Next
                ' The numeric indexes read below count across the combined columns of int_device
                ' and int_det. Adding or reordering columns in either table shifts which values
                ' they return.
                cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? ", con)
                cmd.Parameters.AddWithValue("?", rsdname)
                drint = cmd.ExecuteReader

                While drint.Read()
                    ' interface_type is not declared in this method, so it is shared state and
                    ' keeps the last interface name after the loop.
                    interface_type = drint(3)

                    rsintip = drint(4)
                    rsipintmar = drint(5)


                    rs234 = drint(9) ' intdescvar

                    ' Finds the extra address and mask for this interface and device number,
                    ' ignoring rows whose address is 'UA'. Only the first matching row is used;
                    ' without one, both values read "Not Set".
                    cmd1 = New OleDbCommand("select ip_fulladd,subnet_mask from IPV_Info where int_name=? and ref=" & rsd1 & " and ip_fulladd<>'UA'", con)
                    cmd1.Parameters.AddWithValue("?", interface_type)
                    dr1 = cmd1.ExecuteReader

                    If dr1.HasRows = True Then
                        dr1.Read()
                        rs2459 = dr1.Item(0)
                        ripintmar = dr1.Item(1)
                    Else
                        rs2459 = "Not Set"
                        ripintmar = "Not Set"
                    End If
                    dr1.Close()

                    rs56str = fetchlineconsolpass()

                    rs45str = fetchauxpass()

                    rs1345str = fetchvtypass()


                    If rs56str <> "nill" Then
                        lookup345tstr = lookup345tstr & vbCrLf & "line cons 0" & vbCrLf & "Password " & rs56str & vbCrLf & "login"
                    Else
                        lookup345tstr = lookup345tstr & vbCrLf & "line cons 0"
                    End If

                    If rs45str <> "nill" Then
                        lookup345tstr = lookup345tstr & vbCrLf & "line aux 0" & vbCrLf & "Password " & rs45str & vbCrLf & "login"
                    Else
                        lookup345tstr = lookup345tstr & vbCrLf & "line aux 0"

                    End If


                    If rs1345str <> "nill" Then
                        lookup345tstr = lookup345tstr & vbCrLf & "line vty 0 4 " & vbCrLf & "Password " & rs1345str & vbCrLf & "login"
                    Else
                        lookup345tstr = lookup345tstr & vbCrLf & "line vty 0 4"

                    End If

                    ' Example: hostname R1 with interface Serial0 yields lines for hostname,
                    ' interface, ip address, mask address, ipv6 address, ipv6 mask address and
                    ' description, in that order. The hostname line is repeated in every interface
                    ' block.
                    intserialconfig = vbCrLf + "hostname " + rshostname + vbCrLf + "interface " + interface_type + vbCrLf + "ip address " + rsintip + vbCrLf + "mask address " + rsipintmar + vbCrLf + "ipv6 address " + rs2459 + vbCrLf + "ipv6 mask address " + ripintmar + vbCrLf + "description " + rs234

                    rsrunmemconf = rsrunmemconf + vbCrLf & intserialconfig

                End While
                drint.Close()


                ' Writes the assembled router text into this device's column of the startup-config
                ' row, using the same column-match rule as fncopy.
                da = New OleDbDataAdapter("SELECT * from " & rvblestble & " where " & "Config_Variable = " & "'startup-config' ", con)
                da.Fill(dtatbl05)

                For Each drow As DataRow In dtatbl05.Rows
                    For Each dc As DataColumn In dtatbl05.Columns

                        If StrComp(dc.ColumnName, rsdname, CompareMethod.Text) = 0 Then

                            cmd = New OleDbCommand("UPDATE " + rvblestble + " SET " + rsdname & " = ?" &
                                                  " where Config_Variable = '" & "startup-config' ", con)
                            cmd.Parameters.Add("?", OleDbType.LongVarWChar).Value = rsrunmemconf
                            cmd.ExecuteNonQuery()

                            Exit For

                        End If

                    Next

                Next
            ElseIf rsdev_cat = "Switch" Then

                ' The previous deviceused is restored in Finally, so even if generation throws,
                ' the caller's current device is unchanged.
                Dim rsprevdevused As String = deviceused
                deviceused = rsdname
                Try
                    intserialconfig = fetch_runningconfdet()
                Finally
                    deviceused = rsprevdevused
                End Try

                da = New OleDbDataAdapter("SELECT * from " & rvblestble & " where " & "Config_Variable = " & "'startup-config' ", con)
                da.Fill(dtatbl05)

                For Each drow As DataRow In dtatbl05.Rows
                    For Each dc As DataColumn In dtatbl05.Columns

                        If StrComp(dc.ColumnName, rsdname, CompareMethod.Text) = 0 Then
                            cmd = New OleDbCommand("UPDATE " + rvblestble + " SET " + rsdname & " = ?" &
                                                   " where Config_Variable = '" & "startup-config' ", con)
                            cmd.Parameters.Add("?", OleDbType.LongVarWChar).Value = intserialconfig
                            cmd.ExecuteNonQuery()

                            Exit For

                        End If

                    Next

                Next
            End If

        End While

        dr.Close()
    End Sub

    ''' <summary>
    ''' Returns the first column of the first device row whose Device_Name matches. When there is no
    ''' row, the function's Integer default is returned.
    ''' </summary>
    Private Function fetch_device_usedindex(rsdevname As String) As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
        cmd.Parameters.AddWithValue("?", rsdevname)
        dr = cmd.ExecuteReader

        If dr.HasRows = True Then
            dr.Read()
            fetch_device_usedindex = dr.Item(0)
        End If
        dr.Close()

    End Function

    ''' <summary>
    ''' Builds a switch running configuration for deviceused. It takes the banner, default gateway,
    ''' console and vty text and the hostname from the per-device rows, and the Vlan 1 values from
    ''' the FastEthernet1 address, mask and shutdown rows. It then adds twelve fixed FastEthernet
    ''' interfaces and a closing section.
    ''' </summary>
    Private Function fetch_runningconfdet() As String
        Dim da As OleDbDataAdapter
        Dim intstr1, intstr2, intstr, vlanstr, vlanstr2, lookup As String
        Dim intver, intdefgate, conpass, vtypass, passenc As String
        Dim dttbl99 As New DataTable
        Dim int_ind As Integer
        Dim runningconstr As String = ""
        Dim epstr As String = ""
        Dim bataconfstr As String = ""

        Dim snstr As String = ""

        intstr1 = ""
        intstr2 = ""
        vlanstr2 = ""

        intver = fetch_bannerdet()

        intdefgate = fetch_defgatewaydet()

        conpass = fetchlineconsolpass1()

        vtypass = fetch_linevtypass()

        passenc = fetchenandsecretpass()


        If (intver <> "") And (intver <> "Unassigned") Then
            intver = "banner motd # " & intver & " #"



        Else
            intver = ""
        End If

        If (intdefgate <> "") And (intdefgate <> "Unassigned") Then
            intdefgate = "ip default-gateway " & intdefgate

        Else
            intdefgate = ""
        End If

        da = New OleDbDataAdapter("select * from " & rvblestble & " where " & "Config_Variable = " & "'hostname' ", con)
        da.Fill(dttbl99)

        For Each dr As DataRow In dttbl99.Rows
            For Each dc As DataColumn In dttbl99.Columns

                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then

                    snstr = dr(dc)
                    Exit For
                End If

            Next
            Exit For
        Next
        ' Each lookup reuses dttbl99, so rows are cleared before the next Fill and only the
        ' current variable's row is read.
        dttbl99.Rows.Clear()

        da = New OleDbDataAdapter("select * from " & rvblestble & " where " & "Config_Variable = " & "'FastEthernet1_ip_address' ", con)
        da.Fill(dttbl99)

        For Each dr As DataRow In dttbl99.Rows
            For Each dc As DataColumn In dttbl99.Columns

                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then

                    epstr = dr(dc)
                    Exit For
                End If

            Next
            Exit For
        Next
        dttbl99.Rows.Clear()

        da = New OleDbDataAdapter("select * from " & rvblestble & " where " & "Config_Variable = " & "'FastEthernet1_dec_mask' ", con)
        da.Fill(dttbl99)

        For Each dr As DataRow In dttbl99.Rows
            For Each dc As DataColumn In dttbl99.Columns

                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then

                    bataconfstr = dr(dc)
                    Exit For
                End If

            Next
            Exit For
        Next
        dttbl99.Rows.Clear()

        da = New OleDbDataAdapter("select * from " & rvblestble & " where " & "Config_Variable = " & "'FastEthernet1_shutdown' ", con)
        da.Fill(dttbl99)

        For Each dr As DataRow In dttbl99.Rows
            For Each dc As DataColumn In dttbl99.Columns

                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then

                    vlanstr2 = dr(dc)
                    Exit For
                End If

            Next
            Exit For
        Next

        ' The hostname value appears on its own line after a "HostName" label rather than on the
        ' same line.
        runningconstr = "Building configuration..." & vbCrLf &
                        "Current configuration:" & vbCrLf &
                        "!" & vbCrLf &
                        "Version 12.1" & vbCrLf &
                        "no service pad" & vbCrLf &
                        "service timestamps debug uptime" & vbCrLf &
                        "service timestamps log uptime" & vbCrLf &
                        "no service password-encryption" & vbCrLf & "!" & vbCrLf &
                        "HostName" & vbCrLf & snstr & vbCrLf &
                        "!" & vbCrLf & "!" & vbCrLf &
                        "ip subnet - zero" & vbCrLf & "!" & vbCrLf &
                        "spanning-tree extend system-id" & vbCrLf &
                        "!" & vbCrLf &
                        "!" & vbCrLf &
                        "spanning-tree extend system-id" & vbCrLf &
                        "!" & vbCrLf & "!" & vbCrLf

        ' Always twelve ports, numbered 1 to 12. Example: index 3 gives "interface
        ' FastEthernet0/3", "no ip address", the text fetch_switchportdet returns for 3, and "!".
        For int_ind = 1 To 12

            lookup = fetch_switchportdet(int_ind)

            intstr = "interface FastEthernet0/" & int_ind & vbCrLf & "no ip address" & vbCrLf & lookup & vbCrLf & "!" & vbCrLf
            intstr2 = intstr2 + intstr

        Next

        ' The Vlan address and mask values sit on separate lines under their labels, and the
        ' shutdown value follows "no ip route-cache". Empty gateway or banner values still leave
        ' blank lines. The console and vty text surround a fixed "line aux 0".
        vlanstr = "interface Vlan 1" & vbCrLf & "ip address" & vbCrLf & epstr & vbCrLf & "mask address" & vbCrLf & bataconfstr & vbCrLf & "no ip route-cache" & vbCrLf & vlanstr2 & vbCrLf & "!" & vbCrLf & intdefgate & vbCrLf & "ip classless" & vbCrLf & "no ip http server" & vbCrLf & intver & vbCrLf & "!" & vbCrLf & "!" & vbCrLf & conpass & vbCrLf & "line aux 0" & vbCrLf & vtypass & vbCrLf & "!" & vbCrLf & "no scheduler allocate" & vbCrLf & "end"


        ' Final order: header, the twelve interfaces, then the Vlan and closing section.
        intstr2 = intstr2 + vbCrLf + vlanstr
        runningconstr = runningconstr & vbCrLf & intstr2
        fetch_runningconfdet = runningconstr
    End Function
End Module
