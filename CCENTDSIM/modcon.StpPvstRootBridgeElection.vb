' Works out which switch is the spanning-tree root and builds the text a simulated switch prints
' for spanning tree. It covers both per-VLAN data (pvst_info) and single-instance data (stp_info),
' and also checks VTP settings between neighbouring switches. Root election first honours a row
' flagged as root. Otherwise the lowest switch_priority wins, and a tie goes to the lowest MAC
' address from switch_macaddr. Helpers hand back '#'-separated strings such as device#mac or
' priority and timers, and the display functions split them by position, so the field order on
' both sides must stay in step. All queries run on the shared connection con, with deviceused as
' the switch being viewed.
Imports System.Data.OleDb

Partial Module modcon
    ''' <summary>
    ''' Builds the per-VLAN spanning-tree display for deviceused. If deviceused is the elected root,
    ''' the Root ID and Bridge ID sections both show its own priority, MAC and timers. Otherwise the
    ''' Root ID section shows the root's values and the Bridge ID section shows the local switch's
    ''' own values. When the election returns no device name, returnstr is never assigned and the
    ''' function returns Nothing.
    ''' </summary>
    Private Function display_pvstinfo(spvlannum As Integer, spvlanname As String) As String
        Dim rootpriority, swpriority As Long
        Dim cmd1 As OleDbCommand
        Dim returnstr As String
        Dim rdr As OleDbDataReader
        Dim tp_rootswmacaddr As String
        Dim tempmacaddr() As String
        Dim dev_name As String
        Dim sp_rootswitch, sp_rootswmacaddr As String
        Dim swmacaddr As String
        Dim disti As Integer
        Dim pvstins As String
        Dim fwtimer, helotimer, maxagetimer As Integer
        dev_name = ""
        pvstins = ""
        sp_rootswmacaddr = ""
        swmacaddr = ""
        ' The election runs first because its device name decides which of the two display
        ' branches below applies.
        sp_rootswitch = functofind_rootswitchforpvst(spvlannum)
        ' The result "devname#mac" splits into two parts. An election that found nothing returns
        ' "#", which splits into two empty strings and leaves dev_name empty.
        tempmacaddr = Split(sp_rootswitch, "#")
        If UBound(tempmacaddr) > 0 Then
            dev_name = tempmacaddr(0)
            sp_rootswmacaddr = tempmacaddr(1)
        End If
        If dev_name <> "" Then
            If dev_name = deviceused Then
                ' Only the VLAN number, an Integer, is concatenated into the SQL. The device name
                ' is bound to the positional ? placeholder.
                cmd1 = New OleDbCommand("select hello_time,max_age,forward_time,switch_priority from pvst_info where devname=? and vlan_num=" & spvlannum, con)
                cmd1.Parameters.AddWithValue("?", dev_name)
                rdr = cmd1.ExecuteReader
                If rdr.HasRows Then
                    rdr.Read()
                    helotimer = rdr(0)
                    ' A stored 0 is read as an unset timer, so the usual spanning-tree defaults
                    ' are used instead: hello 2, max age 20 and forward delay 15 seconds.
                    If helotimer = 0 Then
                        helotimer = 2
                    End If
                    maxagetimer = rdr(1)
                    If maxagetimer = 0 Then
                        maxagetimer = 20
                    End If
                    fwtimer = rdr(2)
                    If fwtimer = 0 Then
                        fwtimer = 15
                    End If
                    ' This switch is the root, so its own switch_priority fills both the Root ID
                    ' and Bridge ID priority lines below. Without a row, the priority and all
                    ' timers print as 0.
                    rootpriority = rdr(3)
                End If
                rdr.Close()
                pvstins = spvlanname & vbNewLine & "Spanning tree enabled protocol ieee" & vbNewLine & "Root ID Priority " & rootpriority & vbNewLine & "        Address " & sp_rootswmacaddr & vbNewLine & "This bridge is the root" & vbNewLine & "Hello time " & helotimer & " sec Max Age " & maxagetimer & " sec Forward Delay " & fwtimer & " sec" & vbNewLine & "Bridge ID Priority " & rootpriority & vbNewLine & "        Address " & sp_rootswmacaddr & vbNewLine & "Hello time " & helotimer & " sec Max Age " & maxagetimer & " sec Forward Delay " & fwtimer & " sec" & vbNewLine & "[output omitted for brevity]"
                returnstr = pvstins
            Else
                ' Gets the local switch's own MAC for the Bridge ID section. It stays empty if
                ' switch_macaddr has no row for deviceused.
                cmd1 = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                cmd1.Parameters.AddWithValue("?", If(deviceused, ""))
                rdr = cmd1.ExecuteReader
                If rdr.HasRows Then
                    rdr.Read()
                    swmacaddr = rdr(0)
                End If
                rdr.Close()
                ' Priority comes first in this query, unlike the root-branch query above, so the
                ' reader indexes are shifted to match.
                cmd1 = New OleDbCommand("select switch_priority,hello_time,max_age,forward_time from pvst_info where devname=? and vlan_num=" & spvlannum, con)
                cmd1.Parameters.AddWithValue("?", If(deviceused, ""))
                rdr = cmd1.ExecuteReader
                If rdr.HasRows Then
                    rdr.Read()
                    swpriority = rdr(0)
                    helotimer = rdr(1)
                    If helotimer = 0 Then
                        helotimer = 2
                    End If
                    maxagetimer = rdr(2)
                    If maxagetimer = 0 Then
                        maxagetimer = 20
                    End If
                    fwtimer = rdr(3)
                    If fwtimer = 0 Then
                        fwtimer = 15
                    End If
                End If
                rdr.Close()
                ' sp_rootswitch is reused to hold the root's "priority#hello#forward#maxage"
                ' string. Index 1 is hello, 2 is forward delay and 3 is max age. The Address line
                ' still uses the MAC from the earlier election result.
                sp_rootswitch = functofindrootswitchdetforpvst(dev_name, spvlannum)
                Dim sp_rootswarry
                sp_rootswarry = Split(sp_rootswitch, "#")
                ' functofindrootswitchdetforpvst always returns four fields, so this test passes
                ' even when the root has no pvst_info row and every value is 0.
                If UBound(sp_rootswarry) > 0 Then
                    pvstins = spvlanname & vbNewLine & "Spanning tree enabled protocol ieee" & vbNewLine & "Root ID Priority " & sp_rootswarry(0) & vbNewLine & "        Address " & sp_rootswmacaddr & vbNewLine & "Hello time " & sp_rootswarry(1) & " sec" & " Max Age " & sp_rootswarry(3) & " sec " & "Forward Delay " & sp_rootswarry(2) & " sec" & vbNewLine & "Bridge ID Priority " & swpriority & vbNewLine & "        Address " & swmacaddr & vbNewLine & "Hello time " & helotimer & " sec" & " Max Age " & maxagetimer & " sec " & "Forward Delay " & fwtimer & " sec" & vbNewLine & "[output omitted for brevity]"
                End If
                returnstr = pvstins
            End If
        End If
        Return returnstr
    End Function
    ''' <summary>
    ''' Returns dev_name's priority and timers on one VLAN as "priority#hello#forward#maxage".
    ''' Defaults are applied only when a row exists, so a row of 32768,0,0,0 gives "32768#2#15#20"
    ''' and a missing row gives "0#0#0#0". No return type is declared, so the result is typed
    ''' Object.
    ''' </summary>
    Private Function functofindrootswitchdetforpvst(dev_name As String, vlannum As Integer)
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim helotimer, maxagetimer, fwtimer As Integer
        Dim rootpriority As Long
        Dim retstr As String
        cmd = New OleDbCommand("select switch_priority,hello_time,forward_time,max_age from pvst_info where devname=? and vlan_num=" & vlannum, con)
        cmd.Parameters.AddWithValue("?", If(dev_name, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            rootpriority = reader(0)
            helotimer = reader(1)
            fwtimer = reader(2)
            maxagetimer = reader(3)
            If helotimer = 0 Then
                helotimer = 2
            End If
            If maxagetimer = 0 Then
                maxagetimer = 20
            End If
            If fwtimer = 0 Then
                fwtimer = 15
            End If
        End If
        reader.Close()
        retstr = rootpriority & "#" & helotimer & "#" & fwtimer & "#" & maxagetimer
        functofindrootswitchdetforpvst = retstr
    End Function
    ''' <summary>
    ''' Elects the root switch for one VLAN and returns "devname#mac". A pvst_info row flagged
    ''' root_switch wins outright. Otherwise the lowest switch_priority wins, and a tie goes to the
    ''' tied switch with the lowest mac_addr string. With no rows for the VLAN, the result is "#".
    ''' </summary>
    Private Function functofind_rootswitchforpvst(vlnum As Integer) As String
        Dim cmd As OleDbCommand
        Dim disti, d As Integer
        Dim reader As OleDbDataReader
        Dim tempstr As String
        Dim sp_rootswinfo, strmacaddr As String
        Dim rootpriority As Long
        Dim strswdevname As String
        Dim rootcode As Integer
        Dim rootpriorityarry(0) As String
        Dim mac_addr(0) As String
        strswdevname = ""
        strmacaddr = ""
        ' If several rows are flagged as root, only the first one read is used.
        cmd = New OleDbCommand("select devnum,devname from pvst_info where root_switch=Yes and vlan_num=" & vlnum, con)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            strswdevname = reader(1)
            strmacaddr = find_macaddressof_switch(strswdevname)
            sp_rootswinfo = strswdevname & "#" & strmacaddr
            functofind_rootswitchforpvst = sp_rootswinfo
            reader.Close()
        Else
            ' Selects every row at the VLAN's minimum priority but keeps only the first one read.
            ' The count below decides whether that row alone settles the election.
            tempstr = "select devnum,devname,switch_priority from pvst_info where vlan_num=" & vlnum & " and switch_priority=(select min(switch_priority) from pvst_info where vlan_num=" & vlnum & ")"
            cmd = New OleDbCommand(tempstr, con)
            reader = cmd.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                disti = reader(0)
                strswdevname = reader(1)
                rootpriority = reader(2)
            End If
            reader.Close()
            ' rootcode is the number of switches sharing the minimum priority. A value of 1 means
            ' a unique root, more than 1 means a MAC tie-break is needed, and 0 (no rows for the
            ' VLAN) leaves both the name and the MAC empty.
            cmd = New OleDbCommand("select count(switch_priority) from pvst_info where switch_priority=" & rootpriority & " and vlan_num=" & vlnum, con)
            reader = cmd.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                rootcode = reader(0)
            End If

            reader.Close()
            If rootcode <> 0 Then
                If rootcode > 1 Then
                    cmd = New OleDbCommand("select devname from pvst_info where vlan_num=" & vlnum & " and switch_priority=" & rootpriority, con)
                    reader = cmd.ExecuteReader
                    ' Each row is written into the last slot and the array then grows by one.
                    ' After n rows it holds n names followed by one empty slot, and d counts the
                    ' rows.
                    While reader.Read
                        rootpriorityarry(UBound(rootpriorityarry)) = reader(0)
                        ReDim Preserve rootpriorityarry(UBound(rootpriorityarry) + 1)
                        d = d + 1
                    End While
                    reader.Close()
                    If d = 1 Then
                        strswdevname = rootpriorityarry(0)
                        cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                        cmd.Parameters.AddWithValue("?", If(strswdevname, ""))
                        reader = cmd.ExecuteReader
                        If reader.HasRows Then
                            reader.Read()
                            strmacaddr = reader(0)
                            reader.Close()
                        End If
                    Else
                        ' The upper bound stops before the trailing empty slot. mac_addr grows the
                        ' same way, one slot per tied switch plus a trailing empty one, so the
                        ' next loop also stops one short.
                        For disti = 0 To UBound(rootpriorityarry) - 1
                            cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                            cmd.Parameters.AddWithValue("?", If(rootpriorityarry(disti), ""))
                            reader = cmd.ExecuteReader
                            If reader.HasRows Then
                                reader.Read()
                                mac_addr(UBound(mac_addr)) = reader(0)
                            End If
                            reader.Close()
                            ReDim Preserve mac_addr(UBound(mac_addr) + 1)
                        Next
                        strmacaddr = mac_addr(0)
                        ' The lowest MAC by string comparison wins. For tied switches with
                        ' 0000.0000.000a and 0000.0000.0005, the second is chosen because '5'
                        ' sorts before 'a'.
                        For disti = 0 To UBound(mac_addr) - 1
                            If mac_addr(disti) < strmacaddr Then
                                strmacaddr = mac_addr(disti)
                            End If
                        Next
                        ' Maps the winning MAC back to a device name. The first matching row in
                        ' switch_macaddr supplies the name.
                        cmd = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
                        cmd.Parameters.AddWithValue("?", If(strmacaddr, ""))
                        reader = cmd.ExecuteReader
                        If reader.HasRows Then
                            reader.Read()
                            strswdevname = reader(0)
                        End If
                        reader.Close()
                    End If
                ElseIf rootcode = 1 Then
                    ' There is a unique lowest priority, so the device read from the
                    ' minimum-priority query is the root and only its MAC is still needed.
                    cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                    cmd.Parameters.AddWithValue("?", If(strswdevname, ""))
                    reader = cmd.ExecuteReader
                    If reader.HasRows Then
                        reader.Read()
                        strmacaddr = reader(0)
                    End If
                    reader.Close()
                End If
            End If
            sp_rootswinfo = strswdevname & "#" & strmacaddr
            functofind_rootswitchforpvst = sp_rootswinfo
        End If
    End Function
    ''' <summary>
    ''' Builds the single-instance display, with the fixed label VLAN0001, for deviceused when it is
    ''' not the root. The Root ID section comes from functofindrootswitchdet. The Bridge ID section
    ''' comes from deviceused's own stp_info row and MAC, with zero timers replaced by the same
    ''' defaults.
    ''' </summary>
    Private Function functoret_spanningtreeswitchdet1() As String
        Dim switchdet, sp_rootswitchdet, strmacaddr As String
        Dim rootpriority As Long
        Dim reader As OleDbDataReader
        Dim helotimer, maxagetimer, fwtimer As Integer
        Dim cmd As OleDbCommand
        Dim rootswarry() As String
        switchdet = ""
        strmacaddr = find_macaddressof_switch(deviceused)
        cmd = New OleDbCommand("select switch_priority,hello_time,max_age,forward_time from stp_info where devname=?", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            rootpriority = reader(0)
            helotimer = reader(1)
            If helotimer = 0 Then
                helotimer = 2
            End If
            maxagetimer = reader(2)
            If maxagetimer = 0 Then
                maxagetimer = 20
            End If
            fwtimer = reader(3)
            If fwtimer = 0 Then
                fwtimer = 15
            End If
        End If
        reader.Close()
        Dim rootswinfo As String
        rootswinfo = functofindrootswitchdet()
        ' rootswinfo is "mac#priority#hello#forward#maxage", so the line below uses index 4 for
        ' max age and 3 for forward delay. It always has five fields, so the UBound check passes.
        rootswarry = Split(rootswinfo, "#")
        If UBound(rootswarry) > 0 Then
            sp_rootswitchdet = "VLAN0001" & vbNewLine & "Spanning tree enabled protocol ieee" & vbNewLine & "Root ID Priority " & rootswarry(1) & vbNewLine & "        Address " & rootswarry(0) & vbNewLine & "Hello time " & rootswarry(2) & " sec Max Age " & rootswarry(4) & " sec Forward Delay " & rootswarry(3) & " sec"
            switchdet = sp_rootswitchdet & vbNewLine & "Bridge ID Priority " & rootpriority & vbNewLine & "        Address " & strmacaddr & vbNewLine & "Hello time " & helotimer & " sec Max Age " & maxagetimer & " sec Forward Delay " & fwtimer & " sec"
            sp_rootswitchdet = "[output omitted for brevity]"
            switchdet = switchdet & vbNewLine & sp_rootswitchdet & vbNewLine

        End If
        functoret_spanningtreeswitchdet1 = switchdet
    End Function

    ''' <summary>
    ''' Finds the switch flagged rootswitch in tempstp, then reads its MAC from switch_macaddr and
    ''' its priority and timers from stp_info. Returns "mac#priority#hello#forward#maxage". With no
    ''' flagged switch, both lookups are skipped and the result is "#0#0#0#0".
    ''' </summary>
    Private Function functofindrootswitchdet() As String
        Dim rdr As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim rootpriority As Long
        Dim helotimer, fwtimer, maxagetimer As Integer
        Dim reader As OleDbDataReader
        Dim sp_rootdevname, sp_rootmacaddr, returnstr As String
        sp_rootdevname = ""
        sp_rootmacaddr = ""
        cmd = New OleDbCommand("select devname from tempstp where rootswitch=Yes ", con)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            sp_rootdevname = reader(0)
        End If
        reader.Close()
        ' An empty name means no root was flagged, and querying with it would find nothing, so
        ' both lookups depend on a name having been read.
        If sp_rootdevname <> "" Then
            cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
            cmd.Parameters.AddWithValue("?", sp_rootdevname)
            rdr = cmd.ExecuteReader
            If rdr.HasRows Then
                rdr.Read()
                sp_rootmacaddr = rdr(0)
            End If
            rdr.Close()
            cmd = New OleDbCommand("select switch_priority,hello_time,forward_time,max_age from stp_info where devname=?", con)
            cmd.Parameters.AddWithValue("?", sp_rootdevname)
            reader = cmd.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                rootpriority = reader(0)
                helotimer = reader(1)
                fwtimer = reader(2)
                maxagetimer = reader(3)
                If helotimer = 0 Then
                    helotimer = 2
                End If
                If maxagetimer = 0 Then
                    maxagetimer = 20
                End If
                If fwtimer = 0 Then
                    fwtimer = 15
                End If
            End If
            reader.Close()
        End If
        returnstr = sp_rootmacaddr & "#" & rootpriority & "#" & helotimer & "#" & fwtimer & "#" & maxagetimer
        functofindrootswitchdet = returnstr
    End Function
    ''' <summary>
    ''' Builds the single-instance display for a switch that is itself the root, so sp_macaddr and
    ''' its own priority fill both the Root ID and Bridge ID sections. If swdevname has no stp_info
    ''' row, the priority and all timers print as 0, because defaults are applied only inside the
    ''' row check.
    ''' </summary>
    Private Function functoret_spanningtreeswitchdet(ByVal swdevname As String, ByVal sp_macaddr As String) As String
        Dim reader As OleDbDataReader
        Dim retstr As String
        Dim sp_switchdet As String
        Dim rootpriority As Long
        Dim helotimer, maxagetimer, fwtimer As Integer
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("select hello_time,max_age,forward_time,switch_priority from stp_info where devname=?", con)
        cmd.Parameters.AddWithValue("?", If(swdevname, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            helotimer = reader(0)
            If helotimer = 0 Then
                helotimer = 2
            End If
            maxagetimer = reader(1)
            If maxagetimer = 0 Then
                maxagetimer = 20
            End If
            fwtimer = reader(2)
            If fwtimer = 0 Then
                fwtimer = 15
            End If
            rootpriority = reader(3)
        End If
        reader.Close()

        retstr = "VLAN0001" & vbNewLine & "Spanning tree enabled protocol ieee" & vbNewLine & "Root ID Priority " & rootpriority & vbNewLine & "        Address " & sp_macaddr & vbNewLine & "This bridge is the root" & vbNewLine & "Hello time " & helotimer & " sec Max Age " & maxagetimer & " sec Forward Delay " & fwtimer & " sec"
        retstr = retstr & vbNewLine & "Bridge ID Priority " & rootpriority & vbNewLine & "        Address " & sp_macaddr & vbNewLine & "Hello time " & helotimer & " sec Max Age " & maxagetimer & " sec Forward Delay " & fwtimer & " sec"
        sp_switchdet = "[output omitted for brevity]"
        retstr = retstr & vbNewLine & sp_switchdet & vbNewLine
        'end of stp info
        functoret_spanningtreeswitchdet = retstr
    End Function
    ''' <summary>
    ''' Returns the first mac_addr stored for the device name, or an empty string if there is none.
    ''' A Nothing name is bound as an empty string.
    ''' </summary>
    Private Function find_macaddressof_switch(strswdevname As String) As String
        Dim returnstr As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        returnstr = ""
        cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
        cmd.Parameters.AddWithValue("?", If(strswdevname, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            returnstr = reader(0)
        End If
        reader.Close()
        find_macaddressof_switch = returnstr
    End Function
    ''' <summary>
    ''' Runs the same election as functofind_rootswitchforpvst across all of stp_info without a VLAN
    ''' filter, and returns "devname#mac".
    ''' </summary>
    Private Function functofind_rootswitch() As String
        Dim sp_macaddr As String
        Dim disti As Integer
        Dim reader As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim tempstr, sp_switchinfo As String
        Dim sp_rootswitchdevname, strmacaddr As String
        Dim rootpriority As Long
        Dim rootcode As Integer
        sp_rootswitchdevname = ""
        sp_macaddr = ""
        cmd = New OleDbCommand("select devnum,devname from stp_info where root_switch=Yes", con)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            sp_rootswitchdevname = reader(1)
            sp_macaddr = find_macaddressof_switch(sp_rootswitchdevname)
            sp_switchinfo = sp_rootswitchdevname & "#" & sp_macaddr
            functofind_rootswitch = sp_switchinfo
            reader.Close()
        Else
            tempstr = "select devnum,devname,switch_priority from stp_info where switch_priority=(select min(switch_priority) from stp_info)"
            cmd = New OleDbCommand(tempstr, con)
            reader = cmd.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                disti = reader(0)
                sp_rootswitchdevname = reader(1)
                rootpriority = reader(2)
            End If
            reader.Close()
            ' Counts how many switches share the minimum priority, which decides between a single
            ' winner and a MAC tie-break.
            cmd = New OleDbCommand("select count(switch_priority) from stp_info where switch_priority=" & rootpriority, con)
            reader = cmd.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                rootcode = reader(0)
            End If
            reader.Close()
            If rootcode <> 0 Then
                If rootcode > 1 Then
                    ' On a priority tie, the winner is the row with the lowest mac_addr in the
                    ' whole switch_macaddr table, not just among the tied switches. Its dev_name
                    ' replaces the name read earlier.
                    cmd = New OleDbCommand("select dev_name,mac_addr from switch_macaddr where mac_addr=(select min(mac_addr) from switch_macaddr)", con)
                    reader = cmd.ExecuteReader
                    If reader.HasRows Then
                        reader.Read()
                        sp_rootswitchdevname = reader(0)
                        strmacaddr = reader(1)
                    End If
                    reader.Close()
                ElseIf rootcode = 1 Then
                    strmacaddr = find_macaddressof_switch(sp_rootswitchdevname)
                End If
            End If
            sp_switchinfo = sp_rootswitchdevname & "#" & strmacaddr
            functofind_rootswitch = sp_switchinfo
        End If
    End Function
    ''' <summary>
    ''' Decides whether deviceused and the switch it exchanges VTP with agree. They must share the
    ''' same domain name and password, and the interfaces involved must be in trunk mode. Neighbours
    ''' come from the joined interface tables, excluding next hops named UA. When the neighbour is
    ''' in transparent mode, the comparison is made with the switch beyond it.
    ''' </summary>
    Private Function vtpdomainpassmodecheck() As Boolean
        Dim fmsg As String
        Dim tp_vtpmode, otherdevname, tp_vtpdomname, tp_vtppass As String
        Dim tp_otherdevintf, otherdevintf, trunkint, opmodeotherdev As String
        Dim myvtppass, myvtpmode, otherdevvtpmode, othervtppass As String
        Dim othervtpdomainname, myvtpdomain As String
        Dim trunkopmode, othertrunkopmode As String
        Dim trunkint1, myvtptrunkopmode As String
        Dim nextdevname, nexttrunkint As String
        Dim reader As OleDbDataReader
        Dim deviceid As Integer
        Dim cmd As OleDbCommand
        Dim strsql As String
        Dim othertrunkint, myvtptrunkint As String
        strsql = ""
        otherdevvtpmode = ""
        othervtpdomainname = ""
        othervtppass = ""
        opmodeotherdev = ""
        trunkint1 = ""
        otherdevintf = ""
        otherdevname = ""
        othertrunkint = ""
        myvtptrunkopmode = ""
        myvtptrunkint = ""
        ' The local switch's mode, domain and password are read once and compared at the end with
        ' whichever peer is chosen.
        tp_vtpmode = fetch_vtpmode(deviceused)
        tp_vtpdomname = fetch_vtpdomainname(deviceused)
        tp_vtppass = fetch_vtppass(deviceused)
        'to find out directly connected
        strsql = "SELECT int_name,next_hop_devname,next_hop_intname,next_hopip FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and next_hop_devname <>'UA'"
        cmd = New OleDbCommand(strsql, con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = cmd.ExecuteReader
        ' Only neighbours whose fetch_deviceid is 2 are examined, and each one overwrites the
        ' previous values, so the last such row read decides the outcome. Trunk modes are looked
        ' up by interface name plus "_trunk_opmode", on both ends of the link.
        While reader.Read()
            trunkint1 = reader(0)
            otherdevname = reader(1)
            otherdevintf = reader(2)
            myvtptrunkint = trunkint1 & "_trunk_opmode"
            othertrunkint = otherdevintf & "_trunk_opmode"
            deviceid = fetch_deviceid(otherdevname)
            If deviceid = 2 Then
                otherdevvtpmode = fetch_vtpmode(otherdevname)
                othervtpdomainname = fetch_vtpdomainname(otherdevname)
                othervtppass = fetch_vtppass(otherdevname)
                opmodeotherdev = fetch_trunkmode(otherdevname, othertrunkint)
                trunkopmode = fetch_trunkmode(deviceused, myvtptrunkint)
            End If
        End While
        reader.Close()
        ' A transparent neighbour is not treated as the peer. Its own links, taken from
        ' rvblestble, are searched for the next switch with device id 2, and that switch's domain,
        ' password and trunk mode on its interface are used instead.
        If otherdevvtpmode = "transparent" Then
            strsql = "SELECT int_name,next_hop_devname,next_hop_intname,next_hopip FROM " & rvblestble & " INNER JOIN " & riptbl & " ON [" & rvblestble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rvblestble & "].[dev_name] = ? and next_hop_devname <>'UA'"
            cmd = New OleDbCommand(strsql, con)
            cmd.Parameters.AddWithValue("?", If(otherdevname, ""))
            reader = cmd.ExecuteReader
            While reader.Read()
                trunkint = reader(0)
                nextdevname = reader(1)
                otherdevintf = reader(2)
                nexttrunkint = otherdevintf & "_trunk_opmode"
                deviceid = fetch_deviceid(nextdevname)
                If deviceid = 2 Then
                    myvtpmode = fetch_vtpmode(otherdevname)
                    myvtpdomain = fetch_vtpdomainname(nextdevname)
                    myvtppass = fetch_vtppass(nextdevname)
                    myvtptrunkopmode = fetch_trunkmode(nextdevname, nexttrunkint)
                End If
            End While
            reader.Close()
        End If


        If otherdevvtpmode = "transparent" Then
            ' Through a transparent switch, three ports must all be in trunk mode: deviceused's
            ' local port, the transparent switch's port facing deviceused, and the far switch's
            ' port. Domain and password are compared with the far switch only.
            If tp_vtpdomname = myvtpdomain And tp_vtppass = myvtppass And trunkopmode = "trunk" And myvtptrunkopmode = "trunk" And opmodeotherdev = "trunk" Then
                vtpdomainpassmodecheck = True
            Else
                vtpdomainpassmodecheck = False
            End If
        Else
            ' In the direct case, domain and password must equal the neighbour's, and both ends of
            ' the shared link must be in trunk mode.
            If tp_vtpdomname = othervtpdomainname And tp_vtppass = othervtppass And opmodeotherdev = "trunk" And trunkopmode = "trunk" Then
                vtpdomainpassmodecheck = True
            Else
                vtpdomainpassmodecheck = False
            End If
        End If
    End Function
  
End Module
