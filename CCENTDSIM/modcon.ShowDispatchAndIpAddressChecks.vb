' Validates typed addressing values and routes "show" commands to display routines for a simulated
' router and switch console. The IPv6 check turns a prefix ending in "::" plus a "64 eui-64"
' suffix into four zero-padded groups, and leaves the result in both its return value and the
' shared strentaddr. The dotted-quad check first runs the digits-and-dots helper, then
' range-checks each octet. Every character helper removes the first character of a working copy on
' each pass and tests its character code. The show dispatcher rewrites the query into a fixed key,
' captures the variable parts, then runs the first routine whose key matches exactly.
Partial Module modcon
    ''' <summary>
    ''' Holds the prefix-length token exactly as the caller typed it, set only when that token is
    ''' numeric. It is compared with 64 through late-bound conversion, and it keeps its value
    ''' between calls.
    ''' </summary>
    Private prflen As Object

    ''' <summary>
    ''' Expects strvalue to be a prefix such as "2001:db8::" and strvalue1 to be the rest of the
    ''' command, such as "64 eui-64". It returns the prefix expanded to four 4-digit groups, or ""
    ''' when a group fails the checks.
    ''' </summary>
    Private Function validateipv6address(strvalue, strvalue1) As String
        Dim outputdisp As String
        outputdisp = ""
        Dim confignewintaddr As String
        confignewintaddr = ""
        Dim valid_ipaddress As Boolean
        valid_ipaddress = False
        Dim allstrvalues() As String
        ' Splitting on single spaces makes "64 eui-64" into two tokens. With fewer than two
        ' tokens, or any failed outer test below, the function ends without assigning a result, so
        ' the caller gets Nothing rather than "".
        allstrvalues = Split(strvalue1, " ")
        If UBound(allstrvalues) > 0 Then
            If IsNumeric(allstrvalues(0)) Then
                prflen = allstrvalues(0)
                ' The suffix is matched without regard to case, but the length must be exactly 64.
                ' For example, "48 eui-64" skips all processing.
                If UCase(allstrvalues(1)) = "EUI-64" And prflen = 64 Then
                    Dim buildpsotn As Integer
                    ' Only the presence of "::" matters here. Its position is not used when the
                    ' prefix is trimmed below.
                    buildpsotn = InStrRev(strvalue, "::")
                    If buildpsotn > 0 Then
                        Dim eight_str As String
                        Dim allstrvalues1() As String
                        ' Removes the last two characters whatever they are, so the code relies on
                        ' "::" ending the string. For example, "2001:db8::" becomes "2001:db8".
                        eight_str = Mid(strvalue, 1, Len(strvalue) - 2)
                        Dim loopcount2e As Integer
                        Dim anotherstrcount2e As String
                        Dim lenofstr As Integer
                        Dim loopcount As Integer
                        Dim anotherstrcount As String
                        Dim anotherstr As String
                        allstrvalues1 = Split(eight_str, ":")
                        ' Accepts two to four groups, which is the multi-group path. A single
                        ' group takes the ElseIf branch, and five or more groups are rejected.
                        If UBound(allstrvalues1) > 0 And UBound(allstrvalues1) < 4 Then
                            lenofstr = Len(allstrvalues1(0))
                            anotherstrcount = Microsoft.VisualBasic. _
                            Left(allstrvalues1(0), 1)
                            ' The first group must start with 2-9 or a-e/A-E, and with the length
                            ' test that follows it must be a full four characters. So "2001:db8"
                            ' passes, while "db8:1" fails on length.
                            valid_ipaddress = anotherstrcount Like _
                            "[2-9 a-e A-E]"
                            If valid_ipaddress And lenofstr = 4 Then
                                For loopcount = 0 To _
                                UBound(allstrvalues1)
                                    anotherstr = allstrvalues1(loopcount)
                                    lenofstr = Len(anotherstr)
                                    If lenofstr > 0 And lenofstr <= 4 Then
                                        ' The loop runs once per original character. Each pass
                                        ' tests the first remaining character against the hex
                                        ' class and then removes it, so an invalid digit anywhere
                                        ' ends the group with False.
                                        For loopcount2e = 1 To lenofstr

                                            anotherstrcount2e = Microsoft.VisualBasic. _
                                                                Left(anotherstr, 1)
                                            valid_ipaddress = anotherstrcount2e Like "[a-f 0-9 A-F]"
                                            If valid_ipaddress = False Then
                                                Exit For
                                            Else
                                                anotherstr = Right(anotherstr, Len(anotherstr) - 1)
                                            End If
                                        Next
                                    Else
                                        valid_ipaddress = False
                                        Exit For
                                    End If
                                    ' After a group passes, it is left-padded to four digits and a
                                    ' colon is appended. For example, "db8" becomes "0db8:", so
                                    ' every stored group is exactly five characters.
                                    If valid_ipaddress Then
                                        anotherstr = allstrvalues1(loopcount)
                                        If Len(anotherstr) > 0 And Len(anotherstr) = 3 Then
                                            anotherstr = "0" & anotherstr
                                            confignewintaddr = confignewintaddr & anotherstr & ":"
                                        ElseIf Len(anotherstr) > 0 And Len(anotherstr) = 2 Then
                                            anotherstr = "00" & anotherstr
                                            confignewintaddr = confignewintaddr & anotherstr & ":"
                                        ElseIf Len(anotherstr) > 0 And Len(anotherstr) = 1 Then
                                            anotherstr = "000" & anotherstr
                                            confignewintaddr = confignewintaddr & anotherstr & ":"
                                        ElseIf Len(anotherstr) > 0 And Len(anotherstr) = 4 Then
                                            confignewintaddr = confignewintaddr & anotherstr & ":"
                                        End If
                                    Else
                                        ' One bad group stops the outer loop. valid_ipaddress
                                        ' stays False, so the groups collected so far are thrown
                                        ' away below.
                                        Exit For
                                    End If
                                Next
                            Else
                                valid_ipaddress = False
                            End If
                        ElseIf UBound(allstrvalues1) = 0 Then
                            lenofstr = Len(eight_str)
                            anotherstrcount = Microsoft.VisualBasic. _
                            Left(eight_str, 1)
                            valid_ipaddress = anotherstrcount Like "[2-9 a-e A-E]"
                            If valid_ipaddress And lenofstr = 4 Then
                                anotherstr = eight_str
                                lenofstr = Len(anotherstr)
                                If lenofstr > 0 And lenofstr <= 4 Then
                                    For loopcount2e = 1 To lenofstr

                                        anotherstrcount2e = Microsoft.VisualBasic. _
                                                            Left(anotherstr, 1)
                                        valid_ipaddress = anotherstrcount2e Like "[a-f 0-9 A-F]"
                                        If valid_ipaddress = False Then
                                            Exit For
                                        Else
                                            anotherstr = Right(anotherstr, Len(anotherstr) - 1)
                                        End If
                                    Next
                                Else
                                    valid_ipaddress = False
                                End If
                                If Len(eight_str) > 0 And Len(eight_str) = 3 Then
                                    eight_str = "0" & eight_str
                                    confignewintaddr = confignewintaddr & eight_str & ":"""
                                ElseIf Len(eight_str) > 0 And Len(eight_str) = 2 Then
                                    eight_str = "00" & eight_str
                                    confignewintaddr = confignewintaddr & eight_str & ":"
                                ElseIf Len(eight_str) > 0 And Len(eight_str) = 1 Then
                                    eight_str = "000" & eight_str
                                    confignewintaddr = confignewintaddr & eight_str & ":"
                                ElseIf Len(eight_str) > 0 And Len(eight_str) = 4 Then
                                    confignewintaddr = confignewintaddr & eight_str & ":"
                                End If
                            Else
                                valid_ipaddress = False
                            End If
                        Else
                            valid_ipaddress = False
                        End If
                        If valid_ipaddress Then
                            ' Drops the trailing colon. The remaining length shows how many groups
                            ' there are: 4, 9, 14 or 19 characters for one to four groups.
                            confignewintaddr = Left(confignewintaddr, Len(confignewintaddr) - 1)
                            ' Pads with "0000" groups up to four, so the result always covers 64
                            ' bits. For example, "2001:0db8" (9 chars) becomes
                            ' "2001:0db8:0000:0000". A 19-character value is already complete and
                            ' passes through unchanged.
                            If Len(confignewintaddr) > 0 And Len(confignewintaddr) = 9 Then
                                confignewintaddr = confignewintaddr & ":0000:0000"
                            ElseIf Len(confignewintaddr) > 0 And Len(confignewintaddr) = 4 Then
                                confignewintaddr = confignewintaddr & ":0000:0000:0000"
                            ElseIf Len(confignewintaddr) > 0 And Len(confignewintaddr) = 14 Then
                                confignewintaddr = confignewintaddr & ":0000"
                            End If
                            validateipv6address = confignewintaddr
                            ' Also stores the expanded prefix in the module-level strentaddr, so
                            ' later code can read it without the return value.
                            strentaddr = confignewintaddr
                        Else
                            confignewintaddr = ""
                            validateipv6address = confignewintaddr
                        End If
                    End If
                End If
            End If
        End If
    End Function
    Private Function validateipaddandmask(ByVal v As String, ByVal cmdval As String) As Boolean
        ' A slash-style mask such as "/24" is rejected before any parsing.
        If InStr(cmdval, "/") > 0 Then
            validateipaddandmask = False
            Exit Function
        End If
        ' Any character other than a digit or a dot fails here. Empty input also fails, because
        ' the helper returns False when its loop never runs.
        If condto_check_aplphanumeric(cmdval) = False Then
            validateipaddandmask = False
            Exit Function
        End If
        Dim strng_array() As String
        strng_array = Split(cmdval, ".")
        Dim arrycnt As Integer
        Dim countup As Integer
        arrycnt = UBound(strng_array)
        ' Only exactly three dots gives four parts. Any other count skips the loop and leaves the
        ' result at its default of False.
        If arrycnt = 3 Then
            For countup = 0 To arrycnt
                ' Resetting to False on each pass means an empty part, as in "10..0.1", exits the
                ' loop with False.
                validateipaddandmask = False
                If strng_array(countup) <> "" Then
                    ' Each part is a string, and it is converted to a number for both bounds
                    ' through late-bound comparison. For example, "007" counts as 7 and passes.
                    If strng_array(countup) >= 0 And strng_array(countup) <= 255 Then
                        validateipaddandmask = True
                    Else
                        validateipaddandmask = False
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Returns True only for a non-empty string made entirely of digits (codes 48-57) and dots
    ''' (code 46). For example, "1.2" is True and "1a" is False.
    ''' </summary>
    Private Function condto_check_aplphanumeric(ByVal cmdval As String) As Boolean
        condto_check_aplphanumeric = False
        Dim onlykeystrng As Integer
        Dim loopcount1 As Integer
        Dim singlekeycheck1aa As String
        Dim singlekeycheckaa As String
        singlekeycheckaa = cmdval
        ' The loop count is fixed at the original length while the working copy shrinks by one
        ' character per pass, so each character is tested exactly once.
        For loopcount1 = 1 To Len(cmdval)
            singlekeycheck1aa = Microsoft.VisualBasic. _
                                Left(singlekeycheckaa, 1)
            onlykeystrng = Microsoft.VisualBasic.Asc(singlekeycheck1aa)
            If (onlykeystrng >= 48 And onlykeystrng <= 57) Or onlykeystrng = 46 Then
                condto_check_aplphanumeric = True
            Else
                condto_check_aplphanumeric = False
                Exit For
            End If
            singlekeycheckaa = Microsoft.VisualBasic. _
                               Right(singlekeycheckaa, Len(singlekeycheckaa) - 1)
        Next
    End Function
    ''' <summary>
    ''' Same scan as the digits-and-dots helper, but allows only the codes 48-57. "123" is True,
    ''' while "12.3" and "" are False.
    ''' </summary>
    Private Function condtocheck_numeric(ByVal cmdval As String) As Boolean
        condtocheck_numeric = False
        Dim onlykeystrng As Integer
        Dim loopcount1 As Integer
        Dim singlekeycheck1aa As String
        Dim singlekeycheckaa As String
        singlekeycheckaa = cmdval
        For loopcount1 = 1 To Len(cmdval)
            singlekeycheck1aa = Microsoft.VisualBasic. _
                                Left(singlekeycheckaa, 1)
            onlykeystrng = Microsoft.VisualBasic.Asc(singlekeycheck1aa)
            If onlykeystrng >= 48 And onlykeystrng <= 57 Then
                condtocheck_numeric = True
            Else
                condtocheck_numeric = False
                Exit For
            End If
            singlekeycheckaa = Microsoft.VisualBasic. _
                               Right(singlekeycheckaa, Len(singlekeycheckaa) - 1)
        Next
    End Function
    ''' <summary>
    ''' Accepts only ASCII digits and letters (codes 48-57, 65-90 and 97-122). Any space, hyphen or
    ''' punctuation returns False, as does an empty string.
    ''' </summary>
    Private Function condtocheck_alphabetic(ByVal cmdval As String) As Boolean
    'check if its alphanumeric
        condtocheck_alphabetic = False
        Dim onlykeystrng As Integer
        Dim loopcount1 As Integer
        Dim singlekeycheck1aa As String
        Dim singlekeycheckaa As String
        singlekeycheckaa = cmdval
        For loopcount1 = 1 To Len(cmdval)
            singlekeycheck1aa = Microsoft.VisualBasic. _
                                Left(singlekeycheckaa, 1)
            onlykeystrng = Microsoft.VisualBasic.Asc(singlekeycheck1aa)
            If (onlykeystrng >= 48 And onlykeystrng <= 57) Or (onlykeystrng >= 65 And onlykeystrng <= 90) Or (onlykeystrng >= 97 And onlykeystrng <= 122) Then
                condtocheck_alphabetic = True
            Else
                condtocheck_alphabetic = False
                Exit For
            End If
            singlekeycheckaa = Microsoft.VisualBasic. _
                               Right(singlekeycheckaa, Len(singlekeycheckaa) - 1)
        Next
    End Function
    ''' <summary>
    ''' Turns a show query into one fixed key per command and puts the variable parts (port, VLAN,
    ''' IP, controller) into locals. It then runs the display routine for the first exactly matching
    ''' key. An unmatched query does nothing.
    ''' </summary>
    Private Sub showcmddisplay(ByVal showquery As String)
        Dim spl_ip_addr As String
        Dim portnum As String
        Dim vln_num As Integer
        spl_ip_addr = ""
        ' portnum is first taken from the incoming query. Some switch and controller branches
        ' below overwrite it with a token from query_rec.
        portnum = functo_retportnum(showquery)
        showquery = functo_retipv6det(showquery)
        Dim getsh_res() As String
        getsh_res = Split(showquery, " ")
        ' VB's And evaluates both sides, so every indexed scmds element tested in these conditions
        ' is read whichever test fails.
        If scmds(1) = "mpls" And scmds(2) = "forwarding-table" Then
            Dim mpls_arr() As String
            mpls_arr = Split(query_rec, " ")
            If UBound(mpls_arr) = 3 Then
                spl_ip_addr = mpls_arr(3)
                showquery = "show Router mpls forwarding-table " & spl_ip_addr
            End If
        End If
        If scmds(1) = "spanning-tree" And scmds(2) = "vlan" Then
            ' "vln_num" here is literal text in the key, not the variable. The number itself is
            ' read into vln_num from the fourth token of query_rec.
            showquery = "show Switch spanning-tree vlan vln_num"
            Dim getsh_reswa() As String
            Dim vln_numtoa As Integer
            getsh_reswa = Split(query_rec, " ")

            ' Assigning the token to an Integer converts it implicitly. A non-numeric token would
            ' raise a cast exception here.
            vln_numtoa = getsh_reswa(3)
            vln_num = CInt(vln_numtoa)
        End If
        If scmds(1) = "interfaces" And scmds(2) = "FastEthernet" And scmds(4) = "switchport" Then
            ' Literal placeholder key. The interface number is taken from the fourth token of
            ' query_rec and passed to the display routine.
            showquery = "show Switch interfaces FastEthernet port_num switchport"
            Dim getsh_reswa() As String
            getsh_reswa = Split(query_rec, " ")
            portnum = getsh_reswa(3)
        End If
        If scmds(1) = "port-security" And scmds(2) = "interface" And UCase(scmds(3)) = "FASTETHERNET" Then
            showquery = "show Switch port-security interface FastEthernet port_num"
            Dim getsh_resa() As String
            getsh_resa = Split(query_rec, " ")
            ' For port-security the interface token sits one position later (index 4), because
            ' "interface" comes before the FastEthernet number.
            portnum = getsh_resa(4)
        End If
        If scmds(1) = "vlan" And scmds(2) = "id" Then
            showquery = "show Switch vlan id port_num"
            Dim getsh_resa() As String
            getsh_resa = Split(query_rec, " ")
            portnum = getsh_resa(3)
        End If
        ' Appends the loopback number to the shared interface_type, so the IPv6 interface branch
        ' compares against the numbered name. The changed value no longer equals "loopback", so it
        ' is not appended twice.
        If interface_type = "loopback" Then
            interface_type = "loopback" & loopback_int_num
        End If
        If scmds(1) = "controller" Then
            Dim mpls_arr1() As String
            mpls_arr1 = Split(query_rec, " ")
            ' Joins the third and fourth raw tokens, such as a type and a slot, into one argument.
            ' The key built from it is matched by the controller branch below.
            portnum = mpls_arr1(2) & " " & mpls_arr1(3)
            showquery = "show Router controller " & portnum
        End If
        ' getsh_res still holds the tokens of the query before the rewrites. "show Router
        ' interfaces serial" matches at indexes 2 and 3. If the frame-relay check then returns
        ' True, the sub returns and no display routine runs.
        If UBound(getsh_res) = 3 Then
            If getsh_res(2) = "interfaces" And getsh_res(3) = "serial" Then
                If condtocheck_encapsulation_isframe_relay(showquery) Then
                    Exit Sub
                End If
            End If
        End If
        ' Re-split from the raw input so that a bare "show vlan-membership" (two tokens) maps to
        ' the switch key.
        getsh_res = Split(query_rec, " ")
        If UBound(getsh_res) > 0 Then
            If UBound(getsh_res) = 1 Then
                If getsh_res(1) = "vlan-membership" Then
                    showquery = "show Switch vlan-membership"
                End If
            End If
        End If
        ' An exact-match chain in which the first equal key wins. Keys that include portnum,
        ' spl_ip_addr or interface_type are built at comparison time from the values captured
        ' above.
        If showquery = "show Switch version" Then
            disp_switch_versdet()
        ElseIf showquery = "show Router version" Then
            disp_router_versdet()
        ElseIf showquery = "show history" Then
            proctodisp_historycomand()
        ElseIf showquery = "show Switch flash" Then
            disp_switchflashdet()
        ElseIf showquery = "show Router flash" Then
            disp_routerflashdet()
        ElseIf showquery = "show Router controller " & portnum Then
            procto_showcontroller(portnum)
        ElseIf showquery = "show Switch banner" Or showquery = "show Router banner" Then
            disp_routerswitchbanner()
        ElseIf showquery = "show Switch interfaces" Then
            disp_switchintdet()
        ElseIf showquery = "show Router interfaces" Then
            disp_routerintdet()
        ElseIf showquery = "show Router interfaces serial" Or showquery = "show Router interfaces ethernet" Or showquery = "show Router interfaces fastethernet" Then
            disp_routerintdet1()
        ElseIf showquery = "show Router ip interface brief" Then
            disp_routerip_interfacedet()
        ElseIf showquery = "show Switch ip interface brief" Then
            display_switchipintdet()
        ElseIf showquery = "show clock" Then
            ' Writes straight to buffer1 instead of calling a routine. Hour, minute and second are
            ' not zero-padded, and they are followed by the weekday, the day, the full month name,
            ' the year and CRLF.
            buffer1 = DateTime.Now.ToString("h:m:s dddd, dd MMMM yyyy") & vbCrLf
        ElseIf showquery = "show Router running-config" Then
            disp_routerrunningconfigdet()
        ElseIf showquery = "show Switch running-config" Then
            disp_switch_running_config()
        ElseIf showquery = "show Switch startup-config" Then
            disp_switch_startupconfig()
        ElseIf showquery = "show Router startup-config" Then
            disp_router_startupconfig()
        ElseIf showquery = "show Router compress" Then
            disp_routercompressdet()
        ElseIf showquery = "show Router hosts" Then
            display_router_hostdet()
        ElseIf showquery = "show Router cdp" Then
            disp_routercdpdet()
        ElseIf showquery = "show Router cdp interface" Then
            disp_routercdpinterfacedet()
        ElseIf showquery = "show Router cdp traffic" Then
            disp_routercdptrafficdet()
        ElseIf showquery = "show Router cdp neighbors" Then
            disp_routercdpneighdet()
        ElseIf showquery = "show Router access-list" Then
            disp_routeracclistdet()
        ElseIf showquery = "show Router arp" Or showquery = "show Router ip arp" Then
            disp_routerarpdet()
        ElseIf showquery = "show Router protocols" Then
            procto_showrouter_protocols()
        ElseIf showquery = "show Router users" Then
            disp_routerusersdet()
        ElseIf showquery = "show Router sessions" Then
            disp_routersessiondet()
        ElseIf showquery = "show Router frame-relay lmi" Then
            disp_routerframerelaylmidet()
        ElseIf showquery = "show Router frame-relay map" Then
            disp_routerframerelaymapdet()
        ElseIf showquery = "show Router frame-relay pvc" Then
            disp_routerframerelaypvcdet(showquery)
        ElseIf showquery = "show Router route-map" Then
            disp_routemap_detail()
        ElseIf showquery = "show Router ipv6 interface " & interface_type Then
            disp_routeripv6det()
        ElseIf showquery = "show Router ipv6 interface brief" Then
            disp_routeripv6interfacebrief()
        ElseIf showquery = "show Router ipv6 rip" Then
            disp_ripinfo(showquery)
        ElseIf showquery = "show Router ipv6 protocols" Then
            disp_ripinfo(showquery)
        ElseIf showquery = "show Router ipv6 ospf" Then
            disp_ipv6ospfinfo(showquery)
        ElseIf showquery = "show Router ipv6 route" Then
            disp_ipv6route_info()
        ElseIf showquery = "show Router ip interface" Then
            disp_routeripinterfacedet()
        ElseIf showquery = "show Router ip bgp" Then
            disp_bgpipinfo()
        ElseIf showquery = "show Router ip bgp neighbors" Then
            disp_bgpneginfo()
        ElseIf showquery = "show Router ip bgp summary" Then
            disp_bgpsummaryinfo()
        ElseIf showquery = "show Router ip protocols" Then
            procto_showipprotocols()
        ElseIf showquery = "show Router ip eigrp neighbors" Then
            disp_routereigrpnegdet()
        ElseIf showquery = "show Router ip eigrp topology" Then
            disp_routereigrptopology()
        ElseIf showquery = "show Router ip route" Then
            disp_routeriproutedet()
        ElseIf showquery = "show Router ip ospf" Then
            disp_routeripospf()
        ElseIf showquery = "show Router ip ospf database" Then
            disp_routeripospfdatabase()
        ElseIf showquery = "show Router ip ospf neighbor" Then
            disp_routeripospfneighbors()
        ElseIf showquery = "show Router ip ospf interface" Then
            disp_routerospfinterface()
        ElseIf showquery = "show Router ip nat translations" Then
            disp_routernattransdet()
        ElseIf showquery = "show Router ip dhcp binding" Then
            disp_dhcp_info()
        ElseIf showquery = "show Switch interfaces trunk" Then
            disp_switcginterfacetrunkdet()
        ElseIf showquery = "show Switch interfaces FastEthernet port_num switchport" Then
            disp_switch_portdet(portnum)
        ElseIf showquery = "show Switch mac-address-table" Then
            disp_switch_macaddtbldet()
        ElseIf showquery = "show Switch vlan" Then
            disp_switch_vlandet()
        ElseIf showquery = "show Switch vlan-membership" Then
            disp_switch_vlanmembershipdet()
        ElseIf showquery = "show Switch vtp status" Then
            disp_switch_vtpstatus()
        ElseIf showquery = "show Switch spanning-tree" Then
            disp_spanningtree_info()
        ElseIf showquery = "show Switch spanning-tree vlan vln_num" Then
            If vln_num = 1 Then
                proctosel_desport()
                display_spanningtree_vlaninfo(vln_num)
            Else
                display_pvst_vlaninfo(vln_num)
            End If
        ElseIf showquery = "show Switch spanning-tree summary" Then
            proctosel_desport()
            display_stp_summary()
        ElseIf showquery = "show Router mpls interfaces" Then
            mpls_interface_det()
        ElseIf showquery = "show Router mpls ldp neighbor" Then
            mpls_ldpneighbordet()
        ElseIf showquery = "show Router mpls forwarding-table" Then
            mpls_forwardingtabledet()
        ElseIf showquery = "show Router mpls forwarding-table " & spl_ip_addr Then
            mpls_forwardingtabledet_foragivenip(spl_ip_addr)

        ElseIf showquery = "show Router ip cef" Then
            proctodisp_ipcefdet()
        ElseIf showquery = "show Router ip cef summary" Then
            proctodisp_ipcefsummarydet()
        ElseIf showquery = "show Router tacacs" Then
            procto_disptacacsdet()
        ElseIf showquery = "show Router privilege" Then
            procto_dispprevilegelevel()
        ElseIf showquery = "show Router standby" Then
            procto_displayhsrpstandby()
        ElseIf showquery = "show Router standby brief" Then
            procto_displayhsrpstandbybrief()
        ElseIf showquery = "show Router crypto isakmp policy" Then
            procto_display_cryptoisakmp_policydet()
        ElseIf showquery = "show Router crypto isakmp key" Then
            procto_display_cryptoisakmp_keydet()
        ElseIf showquery = "show Router crypto ipsec transform-set" Then
            proctodisp_tranformset_info()
        ElseIf showquery = "show Router crypto map" Then
            proctodisp_cryptomap_info()
        ElseIf showquery = "show Router crypto isakmp sa" Then
            proctodisp_cryptoisakmp_info()
        ElseIf showquery = "show Router crypto ipsec sa" Then
            proctodisp_cryptoipsecsainfo()
        ElseIf showquery = "show Switch port-security interface FastEthernet port_num" Then
            ' portnum here is the fifth raw token captured in the port-security step, not the
            ' value from functo_retportnum.
            disp_switch_portsecuritydet(portnum)
        ElseIf showquery = "show Switch port-security" Then
            disp_switchportsecurity()
        ElseIf showquery = "show Switch vlan id port_num" Then
            ' Although named portnum, this value is the VLAN id taken from the fourth raw token in
            ' the "vlan id" step.
            disp_switch_vlandet1(portnum)
        ElseIf showquery = "show Router logging" Then
            proctodisp_syslogmessage()
        ElseIf showquery = "show Router ipv6 route static" Then
            procto_disp_ipv6staticroute()
        ElseIf showquery = "show Router ntp associations" Then
            procto_disp_ntpdet()
        End If
    End Sub
End Module
