' Builds switch VTP status and VLAN listing reports for the device named by deviceused and stores
' each finished text in buffer1. Per-device settings come from the table named by rvblestble: each
' row is one Config_Variable and each column holds one device's value. Every lookup therefore
' filters rows by variable, then picks the column whose name matches the device. VLAN entries come
' from vlan_info, whose first two columns are the VLAN number and name and whose ref_dev holds the
' owning device id. The display routines combine these lookups with the VTP mode and the result of
' vtpdomainpassmodecheck to decide which VLANs a device reports.
Imports System.Data.OleDb
Partial Module modcon
    ''' <summary>
    ''' Returns the value stored for device strdevname under the Config_Variable key trunken,
    ''' matching the column name without regard to case; "" comes back when there is no such row or
    ''' column.
    ''' </summary>
    Private Function fetch_trunkmode(ByVal strdevname As String, ByVal trunken As String) As String
        Dim da As OleDbDataAdapter
        Dim dt As New DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim interfacename As String
        Dim returnvalue As String = ""
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ? ", con)
        ' A Nothing key is sent as "" so the query always has a parameter value.
        da.SelectCommand.Parameters.AddWithValue("?", If(trunken, ""))
        da.Fill(dt)
        For Each dr In dt.Rows
            For Each dc In dt.Columns
                If StrComp(dc.ColumnName, strdevname, CompareMethod.Text) = 0 Then
                    returnvalue = dr(dc)
                    Exit For
                End If
            Next
            ' Only the first returned row is examined, so a duplicated key row is ignored.
            Exit For
        Next
        fetch_trunkmode = returnvalue
    End Function
    ''' <summary>
    ''' Returns the first column of the first device row whose name matches; with no match the
    ''' Integer default 0 is returned.
    ''' </summary>
    Private Function fetch_deviceid(ByVal nxtdev As String) As Integer
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
        cmd.Parameters.AddWithValue("?", If(nxtdev, ""))
        Dim dv2eader As OleDbDataReader
        Dim current_dev As Integer
        dv2eader = cmd.ExecuteReader()
        If dv2eader.HasRows = True Then
            dv2eader.Read()
            current_dev = dv2eader(0)
        End If
        ' The reader is closed before returning so con is free for the next command.
        dv2eader.Close()
        fetch_deviceid = current_dev
    End Function
    ''' <summary>
    ''' Reads this device's vtp_mode cell; StrComp without a compare argument compares binary, so
    ''' vbFalse (0) means the column name equals devname exactly, including case.
    ''' </summary>
    Private Function fetch_vtpmode(ByVal devname As String) As String
        Dim da As OleDbDataAdapter

        Dim dt As New DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim vtppasstr As String
        Dim returnvalue As String = ""
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'vtp_mode' ", con)
        da.Fill(dt)
        ' Unlike fetch_trunkmode, every row is scanned, so with duplicate vtp_mode rows the last
        ' one wins.
        For Each dr In dt.Rows
            For Each dc In dt.Columns
                If StrComp(dc.ColumnName, devname) = vbFalse Then

                    vtppasstr = dr(dc)
                    returnvalue = vtppasstr
                    Exit For
                End If
            Next
        Next
        fetch_vtpmode = returnvalue
    End Function
    ''' <summary>
    ''' Same lookup as fetch_vtpmode, but for the vtp_pass setting.
    ''' </summary>
    Private Function fetch_vtppass(ByVal devname As String) As String
        Dim da As OleDbDataAdapter

        Dim dt As New DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim vtppasstr As String
        Dim returnvalue As String = ""
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'vtp_pass' ", con)
        da.Fill(dt)
        For Each dr In dt.Rows
            For Each dc In dt.Columns
                If StrComp(dc.ColumnName, devname) = vbFalse Then

                    vtppasstr = dr(dc)
                    returnvalue = vtppasstr
                    Exit For
                End If
            Next
        Next
        fetch_vtppass = returnvalue
    End Function
    ''' <summary>
    ''' Composes the VTP status report; the VLAN count shown depends on the VTP mode and the
    ''' domain/password check.
    ''' </summary>
    Private Sub disp_switch_vtpstatus()
        Dim devnum As Integer = 0
        Dim domainname As String
        Dim dvreader As OleDbDataReader
        Dim vtprunmode As String
        Dim vtpopmode, buff1, buff2 As String
        Dim countvlans As Integer = 0
        Dim cmd As OleDbCommand
        devnum = functoret_switchdevind()
        vtpopmode = findvtpmode(deviceused)
        ' In client mode VLANs of all devices are counted only when vtpdomainpassmodecheck
        ' succeeds; otherwise the count stays 0.
        If vtpopmode = "client" Then
            If vtpdomainpassmodecheck() = True Then
                cmd = New OleDbCommand("select count(vlan_num) from vlan_info", con)
                dvreader = cmd.ExecuteReader()
                dvreader.Read()
                countvlans = dvreader(0)
                dvreader.Close()
            End If
        ElseIf vtpopmode = "server" Then
            ' A server counts every VLAN when the check passes, and only the VLANs whose ref_dev
            ' is its own index when it fails.
            If vtpdomainpassmodecheck() = True Then
                cmd = New OleDbCommand("select count(vlan_num) from vlan_info", con)
                dvreader = cmd.ExecuteReader()
                dvreader.Read()
                countvlans = dvreader(0)
            Else
                cmd = New OleDbCommand("select count(vlan_num) from vlan_info where ref_dev =" & devnum, con)
                dvreader = cmd.ExecuteReader()
                dvreader.Read()
                countvlans = dvreader(0)
            End If
            ' One Close serves whichever server branch opened the reader.
            dvreader.Close()
        ElseIf vtpopmode = "transparent" Then
            ' Transparent mode always counts only the VLANs this switch owns.
            cmd = New OleDbCommand("select count(vlan_num) from vlan_info where ref_dev =" & devnum, con)
            dvreader = cmd.ExecuteReader()
            dvreader.Read()
            countvlans = dvreader(0)
            dvreader.Close()
        End If
        domainname = fetch_vtpdomainname(deviceused)
        vtprunmode = fetch_vtp_prun()
        ' Labels are padded so every colon falls in column 33, e.g. "VTP Version" is 11 characters
        ' plus 21 spaces. The time uses "hh", a 12-hour clock with no AM/PM marker, so 15:04:05
        ' prints as 03:04:05.
        buff1 = "VTP Version" & Space(21) & _
"" & ": 2" & vbCrLf & _
"Configuration Revision" & Space(10) & _
"" & ": " & conf_Rev & vbCrLf & _
"Maximum VLANs supported locally" & Space(1) & _
"" & ": 1005" & vbCrLf & _
"Number of existing VLANs" & Space(8) & _
"" & ": " & countvlans & vbCrLf & _
"VTP Operating Mode" & Space(14) & _
"" & ": " & vtpopmode & vbCrLf & _
"VTP Domain Name" & Space(17) & _
"" & ": " & domainname & vbCrLf & _
"VTP Pruning Mode" & Space(16) & _
"" & ": " & vtprunmode & vbCrLf & _
"VTP V2 Mode" & Space(21) & _
"" & ": " & "Disabled" & vbCrLf & _
"VTP Traps Generation" & Space(12) & ": Disabled" & vbCrLf & _
"MD5 digest" & Space(22) & ": <removed>" & vbCrLf & _
"Configuration last modified by 0.0.0.0 at " & System.DateTime.Now.ToString("dd-MM-yy") & " " & System.DateTime.Now.ToString("hh:mm:ss")

        buffer1 = buff1 & vbCrLf

    End Sub
    ''' <summary>
    ''' Reads vtp_prun for deviceused directly rather than for a passed-in name; binary comparison
    ''' applies as in fetch_vtpmode.
    ''' </summary>
    Private Function fetch_vtp_prun() As String
        Dim da As OleDbDataAdapter

        Dim dt As New DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim vtppasstr As String
        Dim returnvalue As String = ""
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'vtp_prun' ", con)
        da.Fill(dt)
        For Each dr In dt.Rows
            For Each dc In dt.Columns
                If StrComp(dc.ColumnName, deviceused) = vbFalse Then

                    vtppasstr = dr(dc)
                    returnvalue = vtppasstr
                    Exit For
                End If
            Next
        Next
        fetch_vtp_prun = returnvalue
    End Function
    ''' <summary>
    ''' Reads vtp_domain for strdevname with an exact, case-sensitive column match, looking at the
    ''' first row only.
    ''' </summary>
    Private Function fetch_vtpdomainname(ByVal strdevname As String) As String


        Dim da As OleDbDataAdapter

        Dim dt As New DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim interfacename As String
        Dim returnvalue As String = ""
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'vtp_domain' ", con)
        da.Fill(dt)
        For Each dr In dt.Rows
            For Each dc In dt.Columns
                If StrComp(dc.ColumnName, strdevname) = vbFalse Then

                    interfacename = dr(dc)
                    returnvalue = interfacename
                    Exit For
                End If
            Next
            Exit For
        Next
        fetch_vtpdomainname = returnvalue
    End Function
    ''' <summary>
    ''' Builds the port-to-VLAN membership table for ports FastEthernet0/1 through 0/12.
    ''' </summary>
    Private Sub disp_switch_vlanmembershipdet()
        Dim dv_id As Integer
        Dim cmd7 As OleDbCommand
        Dim da7 As OleDbDataAdapter
        Dim dr71 As OleDbDataReader
        Dim int_buff As Integer = 0
        Dim buff As String
        Dim templogmessage As String = ""
        Dim vlanid, i As Integer
        ' Slot i1 holds the VLAN of port i1 + 1; a port with no matching row or column keeps 0.
        Dim intvlan(15) As Integer
        Dim dtrvtabl As New DataTable
        Dim vlennum As Integer = 0
        Dim vlenname As String
        Dim portname As String
        Dim i1 As Integer = 0
        buff = "Port      VLAN    Membership Type"
        templogmessage = buff
        buff = "-------------------------------"
        templogmessage = templogmessage & vbCrLf & buff
        For i = 1 To 12
            portname = "FastEthernet0/" & i & "_vlan"
            da7 = New OleDbDataAdapter("select * from " & _
                        rvblestble & " where Config_Variable = '" & portname & "' ", con)
            da7.Fill(dtrvtabl)
            For Each dr7 As DataRow In dtrvtabl.Rows
                For Each dc7 As DataColumn In dtrvtabl.Columns
                    If StrComp(dc7.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        intvlan(i1) = dr7.Item(dc7)
                        ' The port's VLAN number is looked up in vlan_info to see whether that
                        ' VLAN exists.
                        cmd7 = New OleDbCommand("select * from vlan_info where vlan_num = " & intvlan(i1), con)
                        dr71 = cmd7.ExecuteReader()
                        If (dr71.HasRows = True) Then
                            dr71.Read()
                            vlanid = dr71(0)
                            vlenname = dr71(1)
                        End If
                        dr71.Close()
                        ' When the number read back from vlan_info differs from the port's stored
                        ' value, the port is shown in VLAN 1.
                        If intvlan(i1) = Val(vlanid) Then
                            intvlan(i1) = vlanid
                        Else
                            intvlan(i1) = 1
                        End If
                        Exit For
                    End If
                Next
                Exit For
            Next
            i1 += 1
            ' Fill appends to existing rows, and only the first row is read, so without clearing,
            ' every later port would reuse the first port's row.
            dtrvtabl.Rows.Clear()
        Next
        For i = 1 To 12
            ' Port and VLAN columns are padded to width 10; port 3 in VLAN 10 gives "3", 9 spaces,
            ' "10", 8 spaces, then "Static".
            buff = i & Space(10 - Len(CStr(i))) & intvlan(i - 1) & Space(10 - Len(CStr(intvlan(i - 1)))) & "Static"
            templogmessage = templogmessage & vbCrLf & buff
        Next
        buffer1 = templogmessage & vbCrLf
    End Sub
    ''' <summary>
    ''' Builds the VLAN listing: the default VLAN line first, then the section for the switch's VTP
    ''' mode.
    ''' </summary>
    Private Sub disp_switch_vlandet()
        Dim dev_ind As Integer
        Dim intdetailsint1() As Integer
        Dim intvlan(), cntint, cntint1, mapcnt As Integer
        Dim vlanmode As String = ""
        Dim trunkmodes() As String
        Dim defvlandetails, vlan_transdetails, vlan_servdetails, vlan_clientdetails As String
        vlan_transdetails = ""
        vlan_servdetails = ""
        vlan_clientdetails = ""
        ReDim trunkmodes(11)
        defvlandetails = ""
        dev_ind = functoret_switchdevind()
        vlanmode = findvtpmode(deviceused)
        ' Entries 0 to 11 correspond to ports 1 to 12 when disp_defvlandet reads them.
        trunkmodes = functoret_trunkmode()
        defvlandetails = disp_defvlandet(trunkmodes)
        If vlanmode = "transparent" Then
            vlan_transdetails = functoret_vlantransmode(dev_ind)
        ElseIf vlanmode = "server" Then
            vlan_servdetails = functoret_vlanservmode(dev_ind)
        ElseIf vlanmode = "client" Then
            vlan_clientdetails = functoret_vlanclientmode(dev_ind)
        End If
        ' Sections for modes not in use remain "", so they add only blank lines.
        defvlandetails = defvlandetails & vbCrLf & vlan_transdetails & vbCrLf & _
            vlan_servdetails & vbCrLf & vlan_clientdetails
        buffer1 = defvlandetails & vbCrLf
    End Sub
    ''' <summary>
    ''' Lists each VLAN owned by dev_ind with the ports assigned to it.
    ''' </summary>
    Private Function functoret_vlantransmode(ByVal dev_ind As Integer) As String
        Dim returnvalue As String = ""
        Dim cmd23 As OleDbCommand
        Dim da23 As OleDbDataAdapter
        Dim dr23 As OleDbDataReader

        Dim dtrvtabl As DataTable
        Dim strip As String
        Dim portname1 As String
        Dim j, k, p, vlanid As Integer
        Dim vlanname As String
        Dim dtnext As String = ""
        j = 0
        k = 0
        dtrvtabl = New DataTable
        strip = ""
        cmd23 = New OleDbCommand("select * from vlan_info where ref_dev = " & dev_ind, con)
        dr23 = cmd23.ExecuteReader()
        While dr23.Read()
            vlanid = dr23(0)
            vlanname = dr23(1)
            j = 1
            ' For every VLAN, all 12 port rows are queried again and compared against that VLAN's
            ' number.
            While (j <= 12)
                portname1 = "FastEthernet0/" & j & "_vlan"
                da23 = New OleDbDataAdapter("select * from " & _
                            rvblestble & " where Config_Variable = '" & portname1 & "' ", con)
                da23.Fill(dtrvtabl)
                For Each dr23x As DataRow In dtrvtabl.Rows
                    For Each dc23x As DataColumn In dtrvtabl.Columns
                        If StrComp(dc23x.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            p = dr23x.Item(dc23x)
                            ' A port assigned to a different VLAN is skipped.
                            If p <> vlanid Then
                                Exit For
                            Else
                                ' k counts ports already listed in this call and is not reset per
                                ' VLAN, so a wrap to a new line indented 50 spaces occurs when k
                                ' is 5, 9, 13 and so on.
                                If k Mod 4 = 1 And k > 4 Then
                                    dtnext = dtnext & "," & vbCrLf & Space(50) & "fa0/" & j
                                Else
                                    dtnext = dtnext & ",fa0/" & j

                                End If
                                k += 1
                            End If
                            Exit For
                        End If
                    Next
                    Exit For
                Next
                dtrvtabl.Rows.Clear()
                j += 1
            End While
            If dtnext <> "" Then
                ' Drops the leading comma, turning ",fa0/1,fa0/2" into "fa0/1,fa0/2".
                dtnext = Microsoft.VisualBasic.Right(dtnext, Len(dtnext) - 1)
            End If
            ' The VLAN id is padded to 6 characters and the name to 36, so VLAN 10 named Sales
            ' gives "10", 4 spaces, "Sales", 31 spaces; names must be at most 36 characters or
            ' Space receives a negative count and throws.
            strip = strip & vbCrLf & vlanid & Space(6 - Len(CStr(vlanid))) & vlanname & Space(36 - Len(vlanname)) & "active  " & dtnext & vbCrLf

            ' Transparent rows get an extra blank line that the server and client listings do not
            ' add.
            strip = strip & vbCrLf
            dtnext = ""
        End While
        dr23.Close()
        returnvalue = strip
        functoret_vlantransmode = returnvalue
    End Function
    ''' <summary>
    ''' Lists the server's own VLANs with their ports, then, when the domain check passes, the VLANs
    ''' of other devices without ports.
    ''' </summary>
    Private Function functoret_vlanservmode(ByVal dev_ind As Integer) As String
        Dim returnvalue As String = ""
        Dim cmd23 As OleDbCommand
        Dim da23 As OleDbDataAdapter
        Dim dr23 As OleDbDataReader
        Dim dtrvtabl As DataTable
        Dim strip, strnext As String
        Dim portname1 As String
        Dim j, k, m, dataafter As Integer
        Dim vlanname As String
        Dim dtnext As String = ""
        j = 0
        k = 0
        dtrvtabl = New DataTable
        strip = ""
        cmd23 = New OleDbCommand("select * from vlan_info where ref_dev = " & dev_ind, con)
        dr23 = cmd23.ExecuteReader()
        While dr23.Read()
            m = dr23(0)
            vlanname = dr23(1)
            j = 1
            While (j <= 12)
                portname1 = "FastEthernet0/" & j & "_vlan"
                da23 = New OleDbDataAdapter("select * from " & _
                            rvblestble & " where Config_Variable = '" & _
                            portname1 & "' ", con)
                da23.Fill(dtrvtabl)
                For Each dr23x As DataRow In dtrvtabl.Rows
                    For Each dc23x As DataColumn In dtrvtabl.Columns
                        If StrComp(dc23x.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            dataafter = dr23x.Item(dc23x)
                            If dataafter <> m Then
                                Exit For
                            Else
                                ' Same cumulative wrapping rule as in functoret_vlantransmode.
                                If k Mod 4 = 1 And k > 4 Then
                                    dtnext = dtnext & "," & vbCrLf & Space(50) & "fa0/" & j
                                Else
                                    dtnext = dtnext & ",fa0/" & j
                                End If
                                k += 1
                            End If
                            Exit For
                        End If
                    Next
                    Exit For
                Next
                dtrvtabl.Rows.Clear()
                j += 1
            End While
            If dtnext <> "" Then
                dtnext = Microsoft.VisualBasic.Right(dtnext, Len(dtnext) - 1)
            End If
            strip = strip & vbCrLf & m & Space(6 - Len(CStr(m))) & _
                vlanname & Space(36 - Len(vlanname)) & "active  " & dtnext & vbCrLf
            dtnext = ""
        End While
        dr23.Close()
        If (vtpdomainpassmodecheck() = True) Then
            ' VLANs owned by other devices are shown with an empty port list, since dtnext is
            ' always "" here.
            cmd23 = New OleDbCommand("select * from vlan_info where ref_dev<>" & dev_ind, con)
            dr23 = cmd23.ExecuteReader()
            While dr23.Read()
                m = dr23(0)
                vlanname = dr23(1)
                strip = strip & vbCrLf & m & Space(6 - Len(CStr(m))) & _
                    vlanname & Space(36 - Len(vlanname)) & "active  " & dtnext & vbCrLf
                dtnext = ""
            End While

        End If

        dr23.Close()
        strip = strip & vbCrLf
        returnvalue = strip
        functoret_vlanservmode = returnvalue
    End Function
    ''' <summary>
    ''' Lists every VLAN in vlan_info without ports, but only when the domain check passes;
    ''' otherwise the result is a single line break.
    ''' </summary>
    Private Function functoret_vlanclientmode(ByVal dev_ind As Integer) As String
        Dim cmd23 As OleDbCommand
        Dim dr23 As OleDbDataReader
        Dim m As Integer
        Dim vlanname As String
        Dim dtnext As String = ""
        Dim strip As String = ""
        Dim returnvalue As String
        If (vtpdomainpassmodecheck() = True) Then
            cmd23 = New OleDbCommand("select * from vlan_info", con)
            dr23 = cmd23.ExecuteReader()
            While dr23.Read()
                m = dr23(0)
                vlanname = dr23(1)
                strip = strip & vbCrLf & m & Space(6 - Len(CStr(m))) & _
                    vlanname & Space(36 - Len(vlanname)) & "active  " & dtnext & vbCrLf
                dtnext = ""
            End While
            dr23.Close()
        End If
        strip = strip & vbCrLf
        returnvalue = strip
        functoret_vlanclientmode = returnvalue
    End Function
    ''' <summary>
    ''' Builds the header and the line for default VLAN 1, listing the access ports that belong to
    ''' it.
    ''' </summary>
    Private Function disp_defvlandet(ByVal trmode() As String) As String
        Dim returnvalue As String
        Dim da123 As OleDbDataAdapter
        Dim dtrvtabl As DataTable
        Dim defaultvlanstring As String
        Dim dtnext As String = ""
        Dim j As Object
        Dim i, k, cnt As Integer
        k = 0
        dtrvtabl = New DataTable
        defaultvlanstring = "VLAN  NAME    " & Space(28) & "Status  Ports"
        defaultvlanstring = defaultvlanstring & vbCrLf & "----------------------------------------------------------------------------------------------"
        For i = 1 To 12
            ' int_port is not declared here, so its last value, "FastEthernet0/12_vlan", remains
            ' after the call.
            int_port = "FastEthernet0/" & i & "_vlan"
            da123 = New OleDbDataAdapter("select * from " & _
                        rvblestble & " where Config_Variable = '" & _
                        int_port & "' ", con)
            da123.Fill(dtrvtabl)
            For Each dr123 As DataRow In dtrvtabl.Rows
                For Each dc123 As DataColumn In dtrvtabl.Columns
                    If StrComp(dc123.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        j = dr123.Item(dc123)
                        ' A port joins VLAN 1 only when its stored value is 1 and trmode(k) is not
                        ' "trunk"; k runs 0 to 11 alongside i, so trmode needs at least 12
                        ' entries.
                        If j = 1 And Not trmode(k) = "trunk" Then
                            ' Wrapping here uses the port number rather than a count, so new lines
                            ' always begin before fa0/5 and fa0/9, whichever ports precede them.
                            If i Mod 4 = 1 And i > 4 Then
                                dtnext = dtnext & "," & vbCrLf & Space(50) & "fa0/" & i
                            Else
                                dtnext = dtnext & ",fa0/" & i
                            End If
                        Else
                            Exit For
                        End If
                        Exit For
                    End If
                Next
                Exit For
            Next
            k += 1
            dtrvtabl.Rows.Clear()
        Next
        If dtnext <> "" Then
            dtnext = Microsoft.VisualBasic.Right(dtnext, Len(dtnext) - 1)
        End If
        ' "default " plus 28 spaces fills the same 36-character name column that the other
        ' listings pad to.
        defaultvlanstring = defaultvlanstring & vbCrLf & "1     default " & _
                        Space(28) & "active  " & dtnext & vbCrLf
        defaultvlanstring = defaultvlanstring & vbCrLf
        returnvalue = defaultvlanstring
        disp_defvlandet = returnvalue
    End Function
End Module
