' Builds the text of several router show outputs (CEF summary, HSRP standby detail and brief,
' ISAKMP policy and key, IPsec transform sets and crypto maps) for the device named in deviceused.
' It reads them from OleDb tables over the shared connection con. Each display routine first turns
' the device name into a device number with functoret_devnumfrom_routdevtable. It then queries
' riptbl or the HSRP and VPN tables, formats the rows, and assigns the result to buffer1,
' replacing any earlier output. The CEF summary resets the shared arrays stripaddarr and
' deviceinfoarr before its helpers append to them, and it adds up the counts they return. The HSRP
' routines look up the local interface IP and one peer IP in the same group, then decide Active or
' Standby by priority, comparing binary address strings when priorities tie.
Imports CiscoConfProfCCENTDemo
Imports dllfornetdes
Imports CCENTDSIM.modsave

Imports System.Linq
Imports System.Threading.Thread


Imports System.Runtime.InteropServices
Imports System.Environment
Partial Module modcon


    Private Function functo_convert_dotteddecimalto_binary(ByVal strtmpipadd As String) As String
        Dim strbinary As String = ""
        Dim negipdivarr() As String
        negipdivarr = Split(strtmpipadd, ".")


        For Each tmph In negipdivarr
            ' A space follows every octet, and the RTrim below strips the last one.
            strbinary = strbinary + Convert.ToString(CInt(tmph), 2).PadLeft(8, "0") + " "


        Next
        functo_convert_dotteddecimalto_binary = RTrim(strbinary)
    End Function



    ''' <summary>
    ''' Counts CEF prefixes for the local device and writes a summary to buffer1. Three sources feed
    ''' the shared arrays: neighbour networks, local routes and networks two hops away. Only the
    ''' first and third sources add to count1.
    ''' </summary>
    Private Sub proctodisp_ipcefsummarydet()


        Dim cmd1 As OleDb.OleDbCommand
        Dim tmpdevno As Integer
        Dim dr As OleDb.OleDbDataReader
        Dim count1 As Integer
        Dim intops, tmprc As Integer
        Dim strint, tmpip1, strmask, strdevip1, strattachedipdet, strnetwrkaddr As String
        Dim str1 As String
        Dim strtmpstr As String = ""

        strdevip1 = ""
        ' Both arrays are reset to one empty slot. The helpers append by writing at UBound and
        ' then growing, so a trailing empty slot always remains.
        ReDim stripaddarr(0)
        ReDim deviceinfoarr(0)


        ''code added on 4 april for fetching device number with respect to device name 

        tmpdevno = functoret_devnumfrom_routdevtable(deviceused)

        ''*********************************

        count1 = 0

        'fetch negihbour info from rip table

        cmd1 = New OleDb.OleDbCommand("select int_name,next_hop_devname,next_hopip from " & riptbl & " where ref=" & tmpdevno & " and next_hop_devname<>'UA'", con)
        ' Rows are this device's riptbl entries that have a next-hop device other than "UA". Each
        ' one gives an interface name, the neighbour device name and the neighbour IP.
        dr = cmd1.ExecuteReader()


        Do While dr.Read() = True
            strint = dr(0)

            ' Only interfaces for which checkmplsenabled returns True contribute neighbour
            ' networks.
            If checkmplsenabled(dr(0), tmpdevno, deviceused) = True Then
                str1 = dr(1)
                strtmpstr = dr(2)

                ' The helper appends the neighbour's networks to stripaddarr and returns how many
                ' it appended; that number is added to the prefix count.
                intops = fetch_negipnetworkaddrdet1_forcefsummary(str1, strtmpstr, strint)
                count1 = count1 + intops
            End If
        Loop

        dr.Close()


        '***************************************
        'fetch local ip routes
        cmd1 = New OleDb.OleDbCommand("select ip,mask from " & riptbl & " where ref=" & tmpdevno & " and ip<>'UA'", con)
        dr = cmd1.ExecuteReader()

        Do While dr.Read() = True

            tmpip1 = dr(0)
            strmask = dr(1)
            ' Each local ip and mask pair is passed through subnetanding and the result is
            ' appended to stripaddarr. These rows leave count1 unchanged.
            tmpip1 = subnetanding(tmpip1, strmask)
            stripaddarr(UBound(stripaddarr)) = tmpip1
            ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)

        Loop

        dr.Close()

        '********************************
        'fetch from other network ips behind the next hop dev

        tmprc = fetchotheripsofthe_nexthopdev1_forcefsummary()
        count1 = count1 + tmprc

        '**************************


        'proc to check whether ipcef is running or not
        'this function is checked only for the default forcefsummary routes when count1=0
        'this has to further need to be verified for the condition when ipcef is disabled

        Dim str2 As String
        ' check_ipcefenabled is consulted only when no prefixes were counted. With count1 = 3, for
        ' example, the output reads "3 prefixes (3/0 fwd/non-fwd)" and "3 entries at this epoch",
        ' whatever CEF's setting is.
        If count1 = 0 And check_ipcefenabled(deviceused) = True Then

            str2 = "IPv4(CEF is enabled And running)"
        ElseIf count1 = 0 And check_ipcefenabled(deviceused) = False Then

            str2 = "% CEF not running"
        Else
            str2 = "IPv4(CEF is enabled And running)" & vbCrLf & "VRF Default:" & vbCrLf & count1 & " prefixes (" & count1 & "/0 fwd/non-fwd)" & "Table id 0, 1 resets" & vbCrLf & "Database epoch: 0 (" & count1 & " entries at this epoch)"

        End If

        ' Overwrites buffer1 rather than appending to it.
        buffer1 = str2 & vbCrLf
        Exit Sub


    End Sub

    ''' <summary>
    ''' Works in two phases. First it buffers every next-hop row of the local device as
    ''' "interface#device#ip" and closes that reader. Then, for each buffered neighbour, it queries
    ''' that neighbour's own next hops, excluding the local device, and counts the networks found on
    ''' each of those second-hop devices.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev1_forcefsummary() As Integer


        'new procedure added on 9 oct 2011
        '-----------------------------------

        Dim tmpdevno As Integer
        Dim intops, tmpdevno1, count1 As Integer
        Dim cmd1, cmd2 As OleDb.OleDbCommand
        Dim dr, dr1 As OleDb.OleDbDataReader
        Dim strnexthopdetarr(0) As String
        Dim strvarr1() As String
        Dim strint1, strdevip1, strintvar, strnxthopdev As String

        count1 = 0
        tmpdevno = functoret_devnumfrom_routdevtable(deviceused)
        Dim strdet As String

        cmd1 = New OleDb.OleDbCommand("select int_name,next_hop_devname,next_hopip from " & riptbl & " where ref=" & tmpdevno & " and next_hop_devname<>'UA'", con)

        dr = cmd1.ExecuteReader()

        Do While dr.Read = True
            ' The split in the second phase depends on no field containing "#". Otherwise the
            ' three parts would shift.
            strdet = dr(0) & "#" & dr(1) & "#" & dr(2)
            strnexthopdetarr(UBound(strnexthopdetarr)) = strdet
            ReDim Preserve strnexthopdetarr(UBound(strnexthopdetarr) + 1)
        Loop

        dr.Close()

        ' The upper bound minus one skips the trailing empty slot. With no rows, UBound is 0 and
        ' the loop does not run.
        For m1 = 0 To UBound(strnexthopdetarr) - 1
            strvarr1 = Split(strnexthopdetarr(m1), "#")
            strint1 = strvarr1(0)
            ' Index 1 is the neighbour device name despite the variable's name, and index 2 is the
            ' neighbour IP. That IP is passed to the helper as its second argument.
            strdevip1 = strvarr1(1)
            strintvar = strvarr1(2)
            tmpdevno1 = functoret_devnumfrom_routdevtable(strdevip1)

            ' Excludes rows whose next hop is the local device, so the walk does not return to
            ' where it started. If(deviceused, "") binds an empty string when deviceused is
            ' Nothing.
            cmd1 = New OleDb.OleDbCommand("select next_hop_devname from " & riptbl & " where ref=" & tmpdevno1 & " and next_hop_devname<>'UA'  and next_hop_devname<>?", con)
            cmd1.Parameters.AddWithValue("@devname", If(deviceused, ""))

            dr1 = cmd1.ExecuteReader()

            Do While dr1.Read = True
                strnxthopdev = dr1(0)

                count1 = count1 + fetchotheripsofthe_nexthopdev1_1_forcefsummary(strint1, strintvar, strnxthopdev)

            Loop

            dr1.Close()

        Next

        fetchotheripsofthe_nexthopdev1_forcefsummary = count1

    End Function

    ''' <summary>
    ''' Reads every addressed interface of the given second-hop device. Loopback addresses are kept
    ''' as they are, and other addresses are passed through subnetanding with their mask. An address
    ''' counts only if checknegipexistalready returns False and checkipaddfinalrepeat, checked
    ''' against deviceinfoarr before the new entry is added, also returns False.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev1_1_forcefsummary(ByVal strint1 As String, ByVal strdevip1 As String, ByVal strtmpnxthopdev As String) As Integer


        Dim tmpdevno As Integer = functoret_devnumfrom_routdevtable(strtmpnxthopdev)
        Dim intops, count1 As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim strint, tmpip, strmask As String
        Dim intlabel, intlabel1 As Integer



        count1 = 0
        cmd = New OleDb.OleDbCommand("select int_name,ip,mask from " & riptbl & " where ref=" & tmpdevno & " and ip<>'UA'", con)

        dr = cmd.ExecuteReader()

        Do While dr.Read = True
            strint = dr(0)
            tmpip = dr(1)
            strmask = dr(2)

            ' The loopback test is case-insensitive because the interface name is upper-cased
            ' before the search.
            If InStr(UCase(strint), "LOOPBACK") > 0 Then
                tmpip = tmpip
            Else
                tmpip = subnetanding(tmpip, strmask)
            End If

            If checknegipexistalready(tmpip) = False Then
                intlabel = generatempls_label()
                intlabel1 = generatempls_label()

                If checkipaddfinalrepeat(deviceinfoarr, tmpip, strdevip1) = False Then

                    count1 = count1 + 1
                End If

                ' The entry "address#neighbour ip" is appended whether or not it was counted. This
                ' happens whenever checknegipexistalready returned False.
                deviceinfoarr(UBound(deviceinfoarr)) = tmpip & "#" & strdevip1
                ReDim Preserve deviceinfoarr(UBound(deviceinfoarr) + 1)

            End If

        Loop


        dr.Close()


        fetchotheripsofthe_nexthopdev1_1_forcefsummary = count1

    End Function

    ''' <summary>
    ''' Reads all riptbl columns of the neighbour device except the row whose ip equals the
    ''' neighbour IP the caller passed. It reads them by position, so the table's column order
    ''' matters. For interfaces passing checkmplsenabled, column 3 is appended to stripaddarr
    ''' (passed through subnetanding with column 4 unless the interface is a loopback), and the
    ''' function returns how many it appended.
    ''' </summary>
    Private Function fetch_negipnetworkaddrdet1_forcefsummary(ByVal strnegdevname As String, ByVal strnegip As String, ByVal strdevintname As String) As Integer

        'function to fetch network address of negihbouring ip address if required
        Dim cmd As OleDb.OleDbCommand
        Dim tmpdevno As Integer
        Dim dr As OleDb.OleDbDataReader
        Dim strtmpipadd As String = ""
        Dim intops As Integer
        Dim strtmpintname, strtmpmask, strtmpaddfrom1, strhexip As String
        Dim intlabel, intlabel1 As Integer
        Dim intcount1 As Integer = 0

        '*******code added on 4 april 2012 for fetching device no with respect to passed device name
        tmpdevno = functoret_devnumfrom_routdevtable(strnegdevname)
        ''******************************************************************************************


        cmd = New OleDb.OleDbCommand("select * from " & riptbl & " where ref=" & tmpdevno & " and ip<>?", con)
        ' OleDb binds parameters by position to the "?" markers, so the name given here plays no
        ' part in matching.
        cmd.Parameters.AddWithValue("@ip", strnegip)

        dr = cmd.ExecuteReader()

        Do While dr.Read = True

            '** chcek whether mpls is enabled or not
            If checkmplsenabled(dr(2), tmpdevno, strnegdevname) = True Then

                strtmpintname = dr(2)
                strtmpmask = dr(3)
                strtmpaddfrom1 = dr(4)
                strhexip = dr(5)
                'negihbour ip address u0 is possible so need to be avoided
                If strtmpmask <> "UA" Then
                    intlabel = generatempls_label()
                    intlabel1 = generatempls_label()

                    If InStr(UCase(strtmpintname), "LOOPBACK") > 0 Then
                        strtmpmask = strtmpmask
                    Else
                        strtmpmask = subnetanding(strtmpmask, strtmpaddfrom1)
                    End If

                    stripaddarr(UBound(stripaddarr)) = strtmpmask
                    ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)
                    intcount1 = intcount1 + 1

                End If

            End If
        Loop

        dr.Close()
        fetch_negipnetworkaddrdet1_forcefsummary = intcount1

    End Function


    ''' <summary>
    ''' Builds the detailed HSRP output. For each tbl_hsrpinfo row of the local device, it reads
    ''' columns by position and looks up the local interface IP and the peer IP in the same group.
    ''' It then gets the state from hsrp_routerstate and appends one block. With no rows, buffer1
    ''' receives only a line break.
    ''' </summary>
    Private Sub procto_displayhsrpstandby()

        Dim hsrppreempt As Boolean

        Dim cmd As OleDb.OleDbCommand

        Dim str As String = ""
        Dim strarr() As String

        Dim tmpdevno As Integer = functoret_devnumfrom_routdevtable(deviceused)

        Dim dr As OleDb.OleDbDataReader
        Dim tmpgrpno As Integer
        Dim tmppriority, tmppreemptstatus As Integer
        Dim strstate, hsrpvirtualip1, strhsrpint As String

        Dim str2, strActiveVirtMacAddress, strLocalVirtMacAddress, str7, str6, str5 As String
        Dim str1 As String = ""
        Dim str3 As String = ""
        Dim str4 As String = ""
        Dim strhsrppri As String
        Dim strvirtualipaddress As String
        Dim stringotherhsrpdevip As String

        cmd = New OleDb.OleDbCommand("select * from tbl_hsrpinfo where ref_dev=" & tmpdevno, con)
        dr = cmd.ExecuteReader()

        If dr.HasRows = True Then

            Do While dr.Read = True

                'fetch hsrp virtual ip address
                strvirtualipaddress = dr(1)

                'fetch hsrp interface
                str5 = dr(6)

                'fetch str5 interface info into str6 to check whether it is wan interface or not
                str6 = str5
                ' The printed interface name is whatever functocheck_waninterfaces returns, not
                ' the stored value.
                str6 = modsave.functocheck_waninterfaces(str6)


                'fetch priority
                tmppriority = dr(2)
                ' A stored priority of 0 means the default of 100. hsrp_routerstate applies the
                ' same default to peers, so the two sides are compared on equal terms.
                If tmppriority = 0 Then
                    tmppriority = 100
                End If

                'fetch preemption
                hsrppreempt = dr(4)

                If hsrppreempt = True Then
                    str3 = "Preemption enabled"

                ElseIf hsrppreempt = False Then

                    str3 = "Preemption disabled"
                End If


                'fetch grp no
                tmpgrpno = dr(3)

                'fetch negihbour preemption
                tmppreemptstatus = dr(5)

                'fetch local virtual mac address
                strLocalVirtMacAddress = dr(7)


                '**************************************************

                str7 = function_toret_refdevipfromhsrptable(tmpdevno, str5)


                'fetch ip address of the other device in the same group
                stringotherhsrpdevip = functiontoret_otherhsrpdevip(tmpdevno, tmpgrpno)


                ' For example, local priority 110 against a peer at 100 gives Active, and against
                ' a peer at 120 gives Standby.
                strstate = hsrp_routerstate(tmpdevno, tmppriority, str7, tmpgrpno, stringotherhsrpdevip)

                If strstate = "Active" Then

                    str4 = "Active router is Local"
                    ' Both an empty string and "UA" mean no peer was found, so "Unknown" is
                    ' printed.
                    If stringotherhsrpdevip <> "" And stringotherhsrpdevip <> "UA" Then
                        str1 = "Standby router is " & stringotherhsrpdevip
                    Else
                        str1 = "Standby router is Unknown"

                    End If
                    strActiveVirtMacAddress = strLocalVirtMacAddress


                ElseIf strstate = "Standby" Then

                    str4 = "Standby router is Local"
                    If stringotherhsrpdevip <> "" And stringotherhsrpdevip <> "UA" Then
                        str1 = "Active router is " & stringotherhsrpdevip
                    Else
                        str1 = "Active router is Unknown"

                    End If


                End If

                ' A block is appended only when the group number is non-zero and the virtual IP is
                ' set. Skipped rows still run all the lookups above.
                If tmpgrpno <> 0 And strvirtualipaddress <> "UA" Then
                    ' The hello and hold times are fixed text, not values read from the table.
                    str = str & str6 & " - Group " & tmpgrpno & vbCrLf & "State is " & strstate & vbCrLf & "Virtual IP address is " & strvirtualipaddress & vbCrLf & "Active Virtual MAC Address is " & strLocalVirtMacAddress & vbCrLf & "Local Virtual MAC Address is " & strLocalVirtMacAddress & vbCrLf & "Hello time 3 sec, hold time 10 sec" & vbCrLf & str3 & vbCrLf & str4 & vbCrLf & str1 & vbCrLf & "Priority " & tmppriority & vbCrLf

                End If

            Loop


            ' The closing note is appended once, after all rows, and only when the device has HSRP
            ' rows.
            str = str & vbCrLf & "[output omitted for brevity]"

        End If

        dr.Close()

        Dim strbu As String
        strbu = str & vbCrLf
        buffer1 = strbu


    End Sub

    ''' <summary>
    ''' Finds a row for the same group number on any other device and reads only the first such row.
    ''' Column 0 gives that device's number and column 6 its interface. With no match, or a device
    ''' number of 0, it returns an empty string; otherwise it returns the IP found by
    ''' functoretdeviceip.
    ''' </summary>
    Private Function functiontoret_otherhsrpdevip(intdevno As Integer, grpno As Integer) As String

        Dim cmd As OleDb.OleDbCommand

        Dim tmpdevno, intdevno1, tmppreemptstatus As Integer
        Dim dr As OleDb.OleDbDataReader
        Dim strhsrpvmacaddress As String
        Dim strdevip As String = ""
        Dim strhsrppri As String = ""


        cmd = New OleDb.OleDbCommand("select * from tbl_hsrpinfo where ref_dev <> " & intdevno & " and standby_grpno=" & grpno, con)
        dr = cmd.ExecuteReader()


        If dr.HasRows = True Then

            dr.Read()

            'first column
            intdevno1 = dr(0)

            'sixth column fetch interface
            strhsrppri = dr(6)


        End If
        dr.Close()

        If intdevno1 <> 0 Then
            'fetch device ip address of the interface from rip table
            strdevip = functoretdeviceip(intdevno1, strhsrppri)
        End If

        functiontoret_otherhsrpdevip = strdevip

    End Function


    ''' <summary>
    ''' Returns column 3 of the first riptbl row matching the device and interface name, or an empty
    ''' string when none matches.
    ''' </summary>
    Private Function functoretdeviceip(ByVal dev_id As Integer, ByVal strinterface As String) As String
        Dim strhsrppri As String = ""

        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader

        cmd = New OleDb.OleDbCommand("select * from " & riptbl & " where ref=" & dev_id & " and int_name=?", con)
        cmd.Parameters.AddWithValue("@intname", strinterface)
        dr = cmd.ExecuteReader()

        If dr.HasRows = True Then

            dr.Read()
            strhsrppri = dr(3)

        End If


        dr.Close()
        functoretdeviceip = strhsrppri

    End Function

    ''' <summary>
    ''' Returns the ip of the first riptbl row for this device and interface, or an empty string.
    ''' Assigning the return value does not leave the function, so the reader is still closed
    ''' afterwards.
    ''' </summary>
    Private Function function_toret_refdevipfromhsrptable(ByVal intdevno As Integer, ByVal strintname As String) As String
        Dim strhsrppri As String = ""
        Dim cmd2 As OleDb.OleDbCommand
        Dim dr2 As OleDb.OleDbDataReader


        cmd2 = New OleDb.OleDbCommand("select ip from " & riptbl & " where int_name=? and ref=" & intdevno, con)
        cmd2.Parameters.AddWithValue("@intname", strintname)


        dr2 = cmd2.ExecuteReader()
        If dr2.HasRows = True Then
            dr2.Read()
            strhsrppri = dr2(0)

        End If

        function_toret_refdevipfromhsrptable = strhsrppri

        dr2.Close()

    End Function


    ''' <summary>
    ''' Starts from Active and walks every other device's row in the same group, treating priority 0
    ''' as 100. A higher peer priority sets Standby, and an equal priority falls back to the address
    ''' comparison. Each row can overwrite the state, so the last deciding row wins. The tie-break
    ''' always compares against the single peer IP passed in, not an address taken from the row.
    ''' </summary>
    Private Function hsrp_routerstate(ByVal intdevno As Integer, ByVal intpriority1 As Integer, ByVal strdevip As String, ByVal intgrpno As Integer, ByVal strdevip1 As String) As String

        Dim cmd2 As OleDb.OleDbCommand
        Dim dr2 As OleDb.OleDbDataReader
        Dim activediff As Integer
        Dim tmppriority2 As Integer
        Dim strstate As String = "Active"    'default is active state ok

        '1. check GRP weather local device state should be active or standby. By default it will be in active state.

        cmd2 = New OleDb.OleDbCommand("select * from tbl_hsrpinfo where ref_dev <> " & intdevno & " and standby_grpno=" & intgrpno, con)
        dr2 = cmd2.ExecuteReader()


        If dr2.HasRows = True Then  'all the devices priority are fetched from the table so that active device will be the one who will have higher priority and in case of if not having higher priority shift state to standy 
            Do While dr2.Read = True
                tmppriority2 = dr2(2)
                If tmppriority2 = 0 Then
                    tmppriority2 = 100
                End If


                If tmppriority2 = intpriority1 Then

                    'then do the ip address checking code here so that device with higher ip address shoudl be active state and another should be in standby state

                    If strdevip <> "" And strdevip <> "UA" And strdevip1 <> "" And strdevip1 <> "UA" Then
                        If String.CompareOrdinal(functo_convert_dotteddecimalto_binary(strdevip), functo_convert_dotteddecimalto_binary(strdevip1)) > 0 Then
                            strstate = "Active"
                        ElseIf String.CompareOrdinal(functo_convert_dotteddecimalto_binary(strdevip), functo_convert_dotteddecimalto_binary(strdevip1)) < 0 Then
                            strstate = "Standby"

                        End If
                    End If
                ElseIf tmppriority2 > intpriority1 Then

                    'device in states other than active
                    strstate = "Standby"
                End If
            Loop
        End If

        dr2.Close()

        hsrp_routerstate = strstate

    End Function


    ''' <summary>
    ''' Produces the same HSRP data as the detailed view, one fixed-width line per row under a
    ''' header. The header is written only when the device has rows.
    ''' </summary>
    Private Sub procto_displayhsrpstandbybrief()

        Dim hsrppreempt As Boolean

        Dim cmd As OleDb.OleDbCommand

        Dim str As String = ""
        Dim strarr() As String

        Dim tmpdevno As Integer = functoret_devnumfrom_routdevtable(deviceused)

        Dim dr As OleDb.OleDbDataReader
        Dim tmpgrpno As Integer
        Dim tmppriority, tmppreemptstatus As Integer
        Dim strstate, hsrpvirtualip1, strhsrpint As String

        Dim str2, strActiveVirtMacAddress, strLocalVirtMacAddress, str7, str6, str5 As String
        Dim str1 As String = ""
        Dim str4 As String = ""
        Dim strhsrppri As String
        Dim strvirtualipaddress As String
        Dim stringotherhsrpdevip As String

        cmd = New OleDb.OleDbCommand("select * from tbl_hsrpinfo where ref_dev=" & tmpdevno, con)
        dr = cmd.ExecuteReader()

        If dr.HasRows = True Then

            str = Space(5) & "P indicates configured to preempt" & vbCrLf & "Interface                   Grp  Pri   P State      Active               Standby               Virtual IP"
            Do While dr.Read = True

                'fetch hsrp virtual ip address
                strvirtualipaddress = dr(1)

                'fetch hsrp interface
                str5 = dr(6)

                'fetch str5 interface info into str6 to check whether it is wan interface or not
                str6 = str5
                str6 = modsave.functocheck_waninterfaces(str6)


                'fetch priority
                tmppriority = dr(2)
                If tmppriority = 0 Then
                    tmppriority = 100
                End If

                'fetch preemption
                hsrppreempt = dr(4)


                'fetch grp no
                tmpgrpno = dr(3)

                'fetch negihbour preemption
                tmppreemptstatus = dr(5)

                'fetch local virtual mac address
                strLocalVirtMacAddress = dr(7)


                '**************************************************

                str7 = function_toret_refdevipfromhsrptable(tmpdevno, str5)

                'fetch ip address of the other device in the same group
                stringotherhsrpdevip = functiontoret_otherhsrpdevip(tmpdevno, tmpgrpno)

                strstate = hsrp_routerstate(tmpdevno, tmppriority, str7, tmpgrpno, stringotherhsrpdevip)

                ' When the local router is Active, the Active column shows "Local" and the Standby
                ' column shows the peer. When it is Standby, the two columns are swapped.
                If strstate = "Active" Then

                    str4 = "Local"
                    If stringotherhsrpdevip <> "" And stringotherhsrpdevip <> "UA" Then
                        str1 = stringotherhsrpdevip
                    Else
                        str1 = "Unknown"

                    End If
                    strActiveVirtMacAddress = strLocalVirtMacAddress


                ElseIf strstate = "Standby" Then

                    str1 = "Local"
                    If stringotherhsrpdevip <> "" And stringotherhsrpdevip <> "UA" Then
                        str4 = stringotherhsrpdevip
                    Else
                        str4 = "Unknown"

                    End If


                End If

                If tmpgrpno <> 0 And strvirtualipaddress <> "UA" Then 'output format
                    ' Columns are padded with Space(width - length). For example, "Fa0/0" gets 23
                    ' spaces and so fills 28 characters. A value longer than its column width
                    ' gives Space a negative count, which raises an exception.
                    str = str & vbCrLf & str6 & Space(28 - Len(str6)) & tmpgrpno & Space(3) & tmppriority & Space(3) & If(hsrppreempt, "P ", "  ") & strstate & Space(11 - Len(strstate)) & str4 & Space(22 - Len(str4)) & str1 & Space(22 - Len(str1)) & strvirtualipaddress

                End If

            Loop

        End If

        dr.Close()

        Dim strbu As String
        strbu = str & vbCrLf
        buffer1 = strbu


    End Sub

    ''' <summary>
    ''' Formats the ISAKMP policy from the first tbl_vpninfo row of the device only. Column 1 is the
    ''' priority, column 2 the authentication method, column 3 the encryption, column 4 the hash,
    ''' column 5 the Diffie-Hellman group and column 6 the lifetime. Without a row, buffer1 receives
    ''' only a line break.
    ''' </summary>
    Private Sub procto_display_cryptoisakmp_policydet()

        Dim cmd As OleDb.OleDbCommand


        Dim dr As OleDb.OleDbDataReader
        Dim tmpdevno, int1, lifetime1 As Integer

        Dim str1, str2, str3, str4, str5 As String

        Dim str6 As String = ""

        tmpdevno = functoret_devnumfrom_routdevtable(deviceused)


        cmd = New OleDb.OleDbCommand("select * from tbl_vpninfo where dev_ref=" & tmpdevno, con)
        dr = cmd.ExecuteReader()


        If dr.HasRows = True Then

            dr.Read()
            int1 = dr(1)
            str1 = dr(2)
            str2 = dr(3)
            str3 = dr(4)

            ' An empty or "UA" hash is shown as SHA-1.
            If str3 = "" Or str3 = "UA" Then
                str3 = "SHA-1"

            End If

            str4 = dr(5)

            lifetime1 = dr(6)
            ' A stored lifetime of 0 is shown as 86400 seconds.
            If lifetime1 = 0 Then
                lifetime1 = 86400
            End If

            ' Only group codes "1", "2" and "5" get a bit-size label. Any other value is printed
            ' as stored.
            If str4 = "1" Then
                str4 = "# 1 (768 bits)"
            ElseIf str4 = "2" Then
                str4 = "# 2 (1024 bits)"
            ElseIf str4 = "5" Then
                str4 = "# 5 (1536 bits)"
            End If


            str6 = "Protection suite of priority " & int1 & vbCrLf & vbCrLf & Space(5) & "encryption algorithm  : " & str2 & vbCrLf & Space(5) & "hash algorithm        : " & str3 & vbCrLf & Space(5) & "authentication method : " & str1 & vbCrLf & Space(5) & "Diffie-Hellman group  : " & str4 & vbCrLf & Space(5) & "lifetime              : " & lifetime1 & " seconds, no volume limit"

        End If

        dr.Close()

        Dim strbu As String
        strbu = str6 & vbCrLf
        buffer1 = strbu


    End Sub

    ''' <summary>
    ''' Lists the preshared key (column 7) and its address (column 8) from the first tbl_vpninfo row
    ''' of the device. The address is padded to 20 characters, so a longer address makes Space
    ''' receive a negative count and throw.
    ''' </summary>
    Private Sub procto_display_cryptoisakmp_keydet()

        Dim cmd As OleDb.OleDbCommand

        Dim dr As OleDb.OleDbDataReader
        Dim tmpdevno As Integer

        Dim str1, kystr, strkeyadd  As String

        Dim strtmpkey As String = ""

        tmpdevno = functoret_devnumfrom_routdevtable(deviceused)

        'Here by default preshared key value and what so ever interfaces provided by the user only those should be fetched
        cmd = New OleDb.OleDbCommand("select * from tbl_vpninfo where dev_ref=" & tmpdevno, con)
        dr = cmd.ExecuteReader()


        If dr.HasRows = True Then

            dr.Read()
            str1 = dr(7) 'preshared key that is user configured
            strkeyadd = dr(8)
            'key address stored in tbl_vpninfo

            strtmpkey = "Hostname/Address    Preshared Key" & vbCrLf & strkeyadd & Space(20 - Len(strkeyadd)) & str1

        End If

        dr.Close()

        Dim strbu As String
        strbu = strtmpkey & vbCrLf
        buffer1 = strbu

    End Sub

    ''' <summary>
    ''' Appends one two-line block per transform-set row of the device, using the set name from
    ''' column 1 and the two transforms from columns 2 and 3. With no rows, buffer1 receives only a
    ''' line break.
    ''' </summary>
    Private Sub proctodisp_tranformset_info()
        Dim cmd As OleDb.OleDbCommand
        Dim tmpdevno As Integer

        Dim dr As OleDb.OleDbDataReader
        Dim tmpstr As String = ""
        tmpdevno = functoret_devnumfrom_routdevtable(deviceused)

        cmd = New OleDb.OleDbCommand("select * from tbl_vpntranformset_info where dev_ref=" & tmpdevno, con)
        dr = cmd.ExecuteReader()

        Do While dr.Read = True

            tmpstr = tmpstr & "Transform Set " & dr(1) & ": { " & dr(2) & " " & dr(3) & " }" & vbCrLf & "will negotiate = Tunnel , }" & vbCrLf

        Loop

        dr.Close()

        Dim strbu As String
        strbu = tmpstr & vbCrLf
        buffer1 = strbu

    End Sub

    ''' <summary>
    ''' Appends one block per crypto map row. Column 1 is the map name, column 2 the peer, column 3
    ''' the transform sets, column 6 the sequence number and column 7 the lifetime.
    ''' </summary>
    Private Sub proctodisp_cryptomap_info()

        Dim cmd As OleDb.OleDbCommand
        Dim tmpdevno, int1, lifetime1 As Integer

        Dim dr As OleDb.OleDbDataReader

        Dim str1, str2, str3, str4 As String
        Dim tmpstr As String = ""

        tmpdevno = functoret_devnumfrom_routdevtable(deviceused)

        cmd = New OleDb.OleDbCommand("select * from tbl_vpncryptomap_info where dev_ref=" & tmpdevno, con)
        dr = cmd.ExecuteReader()

        Do While dr.Read = True

            str1 = dr(1)
            str2 = dr(2)
            str3 = dr(3)

            int1 = dr(6)

            ' fetch_acldetails receives only the device number, nothing from the current row.
            str4 = fetch_acldetails(tmpdevno)

            ' IIf evaluates both branches, but it returns 0 for a DBNull lifetime before any
            ' conversion. A 0 lifetime then becomes 3600 seconds.
            lifetime1 = IIf(IsDBNull(dr(7)), 0, dr(7))
            If lifetime1 = 0 Then
                lifetime1 = 3600

            End If
            tmpstr = tmpstr & "Crypto Map " & str1 & " " & int1 & " ipsec isakmp" & vbCrLf & "Peer - " & str2 & vbCrLf & str4 & vbCrLf & "Current Peer : " & str2 & vbCrLf & "Security association lifetime : " & lifetime1 & " seconds" & vbCrLf & "PFS (Y/N) : N" & vbCrLf & "Transform sets = " & str3 & vbCrLf


        Loop

        dr.Close()

        Dim strbu As String
        strbu = tmpstr & vbCrLf
        buffer1 = strbu


    End Sub

End Module
