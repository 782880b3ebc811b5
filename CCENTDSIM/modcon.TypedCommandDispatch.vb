Partial Module modcon
    ''' <summary>
    ''' Dispatches one typed command by its words in scmds. The first branch whose test holds runs
    ''' and the rest are skipped, so a specific form must come before a broader one it overlaps. VB
    ''' And/Or evaluate every operand, so scmds must have an element at each index tested up to the
    ''' matching branch. A command that matches no branch changes nothing here.
    ''' </summary>
    Private Sub procto_checkthecomandtyped(ByVal int_type As String, ByVal comp_cmd_typed As String)
        ' Stays empty unless the command is "vlan database".
        Dim findvtpserv As String = ""

            ' Any command whose first word is "show" stops here, whatever follows, so no later
            ' branch ever sees a show command.
            If (scmds(0) = "show") Then
                Call condfor_showcommands()
            ElseIf (scmds(0) = "copy" And scmds(1) <> "tftp:" And scmds(2) <> "tftp:") Then
                ' 1 means router and 2 means switch; any other value leaves device_cat unchanged.
                If (dev_used_ind = 1) Then
                    device_cat = "Router"
                ElseIf (dev_used_ind = 2) Then
                    device_cat = "Switch"
                End If

                ' device_cat is set before fncopy runs. "copy running-config startup-config" lands
                ' here because neither scmds(1) nor scmds(2) is "tftp:", while "copy
                ' running-config tftp:" fails this test and falls to the next branch.
                Call fncopy()
            ElseIf (scmds(0) = "copy" And scmds(1) = "running-config" And scmds(2) = "tftp:") Then
                ' dev_select ends False whatever it held; the test only skips writing a value that
                ' is already False.
                If (dev_select = True) Then
                    dev_select = False
                End If
                If (dev_used_ind = 1) Then
                    device_cat = "Router"
                ElseIf (dev_used_ind = 2) Then
                    device_cat = "Switch"
                End If

                ' No transfer happens in this branch; it only switches the prompt to a
                ' host-address question.
                prompt = "Enter host address:"
            ElseIf (scmds(0) = "copy" And scmds(1) = "tftp:" And (scmds(2) = "running-config" Or scmds(2) = "startup-config")) Then
                ' The tftp: source is accepted only with running-config or startup-config as the
                ' target. "copy tftp: flash:" matches no copy branch, because the first one
                ' rejects scmds(1) = "tftp:".
                If (dev_select = True) Then
                    dev_select = False
                End If
                If (dev_used_ind = 1) Then
                    device_cat = "Router"
                ElseIf (dev_used_ind = 2) Then
                    device_cat = "Switch"
                End If

                ' Only this tftp-to-config branch copies query_rec into query_rec1.
                query_rec1 = query_rec

                ' query_rec1 is assigned before the prompt changes, so it holds the command text
                ' that led to this host-address question.
                prompt = "Enter address of remote host[]:"
            ElseIf (scmds(0) = "erase") Then
                Dim sndfla As String
                ' Only the second word is passed on, so "erase startup-config" gives fnerase the
                ' value "startup-config".
                sndfla = scmds(1)
                Call fnerase(sndfla)
            ElseIf (scmds(0) = "resume") Then
                Call Resume_Telnet()
            ElseIf (scmds(0) = "ping" And scmds(1) <> "ipv6" And scmds(1) <> "mpls") Then
                ' "ping ipv6 ..." and "ping mpls ..." are kept out here, so they reach their own
                ' handlers further down.
                Call checkforping()
            ElseIf (scmds(0) = "ipv6" And scmds(1) = "enable") Then
                Call updateipv6_linklocaladdr()
            ElseIf (scmds(0) = "traceroute" And scmds(1) <> "ipv6" And scmds(1) <> "mpls") Then
                ' As with ping, the ipv6 and mpls forms of traceroute are excluded so the later
                ' branches for them can match.
                Call procfortracerout()
            ElseIf (scmds(0) = "ping" And scmds(1) = "ipv6") Then
                Call condtocheck_pingsucforipv6addr()
            ElseIf (scmds(0) = "traceroute" And scmds(1) = "ipv6") Then
                Call routetrace_foripv6()
            ElseIf (scmds(0) = "vlan" And scmds(1) = "database") Then
                ' Entering vlan database raises conf_Rev by one (5 becomes 6) only on a switch
                ' whose VTP mode is server. A router, or a client or transparent switch, leaves it
                ' unchanged.
                findvtpserv = findvtpmode(deviceused)
                ' And evaluates both operands, and the findvtpmode lookup runs before this test,
                ' so a vlan database command looks up the VTP mode even on a router.
                If (dev_used_ind = 2 And findvtpserv = "server") Then
                    conf_Rev = conf_Rev + 1
                End If
            ElseIf (scmds(0) = "spanning-tree") Then
                ' Any command that begins with spanning-tree is handled here. In the "no" form,
                ' only "no spanning-tree vlan" reaches update_stptbl; no branch matches other "no
                ' spanning-tree" commands.
                Call update_stptbl(query_rec)
            ElseIf (scmds(0) = "no" And scmds(1) = "spanning-tree" And scmds(2) = "vlan") Then
                Call update_stptbl(query_rec)
            ElseIf (scmds(0) = "interface" And scmds(1) <> "range") Then
                ' Every interface command except "interface range" goes through this call.
                Call cond_for_interfacerangecommand()
            ElseIf (scmds(0) = "clear" And scmds(1) = "arp-cache") Then
                Call cleararptbl()
            ElseIf (scmds(0) = "interface" And scmds(1) = "range") Then
                ' On a router, "interface range" is accepted but does nothing and keeps the
                ' prompt.
                If (dev_used_ind = 2) Then
                    ' The range handler runs before the prompt moves to range mode.
                    Call interface_range_gen()
                    prompt = "(config-if-range)#"
                End If
            ElseIf (scmds(0) = "line") Then
                ' The words are joined with no separator, so "line vty 0 4" gives ifacetype
                ' "linevty".
                ifacetype = scmds(0) + scmds(1)
            ElseIf (scmds(0) = "no" And scmds(1) = "router" And (scmds(2) = "rip" Or scmds(2) = "ospf" Or scmds(2) = "eigrp" Or scmds(2) = "bgp")) Then
                ' Only these four protocols are removed this way; "no router" with any other word
                ' matches no branch.
                Call condfor_routingprotocol()
            ElseIf (scmds(0) = "no" And scmds(1) = "network") Then
                Call condfor_nonetworkcommand()
            ElseIf ((scmds(0) = "vlan" Or (scmds(0) = "no" And scmds(1) = "vlan")) And scmds(1) <> "database" And prompt = "(vlan)#") Then
                ' The test scmds(1) <> "database" applies to both forms. For "no vlan" it always
                ' holds, because scmds(1) is "vlan" there. Inside the (vlan)# prompt, "vlan 10" is
                ' handled here.
                Call condfor_switchvlancommand()
            ElseIf (scmds(0) = "vlan" And prompt = "(config-vlan)#") Then
                ' In (config-vlan)# mode, "vlan" and "name" go to the same handler as "no vlan" at
                ' (config)#. A plain "vlan 10" typed at (config)# matches none of these vlan
                ' branches.
                Call condfor_switchvlancommand1()
            ElseIf (scmds(0) = "name" And prompt = "(config-vlan)#") Then
                Call condfor_switchvlancommand1()
            ElseIf (scmds(0) = "no" And scmds(1) = "vlan" And prompt = "(config)#") Then
                Call condfor_switchvlancommand1()
            ElseIf (scmds(0) = "vtp" And (scmds(1) = "client" Or scmds(1) = "server" Or scmds(1) = "transparent")) Then
                ' Both spellings pass on just the mode word. "vtp server" sends scmds(1), and "vtp
                ' mode server" sends scmds(2), so the handler gets "server" either way.
                Call vtpmode_insert(scmds(1))
            ElseIf (scmds(0) = "vtp" And scmds(1) = "mode" And (scmds(2) = "client" Or scmds(2) = "server" Or scmds(2) = "transparent")) Then
                Call vtpmode_insert(scmds(2))
            ElseIf (scmds(0) = "network" And prompt <> "(config-dhcp)#") Then
                ' The dhcp-pool prompt is excluded so that a pool's "network" line falls through
                ' to the update_dhcp_tbl branch further down.
                Call condto_endisprotocols()
            ElseIf (scmds(0) = "version" And scmds(1) = "2") Then
                ' Only "version 2" is handled; "version 1" does not reset versno.
                versno = 2
            ElseIf (scmds(0) = "router") Then
                ' "no router ..." never reaches this branch because scmds(0) is "no" there; the
                ' protocol removal branch above handles it.
                Call procto_store_protcolused()
            ElseIf (scmds(0) = "redistribute") Then
                Call condfor_redistributecommand()
            ElseIf (scmds(0) = "default-metric") Then
                Call proctoupdateredist()
            ElseIf (scmds(0) = "area") Then
                Call condfor_areacommand()
            ElseIf (scmds(0) = "write") Then
                Call condfor_writecommand()
            ElseIf (scmds(0) = "telnet") Then
                Call procfor_telnet()
            ElseIf (scmds(0) = "mac-address-table") Then
                Call mac_add(query_rec)
            ElseIf (scmds(0) = "switchport" And scmds(1) = "port-security" And scmds(2) = "mac-address" And scmds(3) = "sticky" And UBound(cmdtypedsplit) = 4) Then
                ' The sticky form is accepted only when cmdtypedsplit has UBound 4, that is five
                ' elements. With any other count it matches no port-security branch, because the
                ' next branches exclude "mac-address" followed by "sticky".
                Call portsec_mac_add(query_rec)
            ElseIf (scmds(0) = "switchport" And scmds(1) = "port-security" And scmds(2) <> "mac-address" And scmds(2) <> "violation") Then
                ' Catches the remaining port-security options, for example "switchport
                ' port-security maximum 2". All four port-security branches share one handler and
                ' pass it query_rec.
                Call portsec_mac_add(query_rec)
            ElseIf (scmds(0) = "switchport" And scmds(1) = "port-security" And scmds(2) = "mac-address" And scmds(3) <> "sticky") Then
                Call portsec_mac_add(query_rec)
            ElseIf (scmds(0) = "switchport" And scmds(1) = "port-security" And scmds(2) = "violation") Then
                Call portsec_mac_add(query_rec)
            ElseIf (scmds(0) = "frame-relay" And scmds(1) = "map" And int_type = "serial") Then
                Call frame_map_insert(query_rec)
            ElseIf (scmds(0) = "frame-relay" And scmds(1) = "map" And int_type <> "serial") Then
                ' When int_type is not "serial", including an empty int_type, nothing is stored
                ' and cmdfnd is cleared instead.
                cmdfnd = False
            ElseIf (scmds(0) = "no" And scmds(1) = "frame-relay" And scmds(2) = "map" And int_type = "serial") Then
                Call frame_map_remove(query_rec)
            ElseIf (scmds(0) = "no" And scmds(1) = "frame-relay" And scmds(2) = "map" And int_type <> "serial") Then
                 cmdfnd = False
            ElseIf (scmds(0) = "no" And scmds(1) = "ip" And scmds(2) = "address" And prompt = "(config-subif)#") Then
                ' This subinterface test comes before the general "no ip address" branches. On
                ' (config-subif)#, "no ip address dhcp" therefore ends here and not at
                ' proctodeletedhcp_clientadd.
                Call frame_subint_remove()
            ElseIf (scmds(0) = "ip" And scmds(1) = "address" And prompt = "(config-subif)#") Then
                ' Because this comes before the "ip address dhcp" branch, that command typed on a
                ' subinterface goes to condfor_ipaddresscommand. Outside (config-subif)#, only the
                ' dhcp form of "ip address" matches a branch.
                Call condfor_ipaddresscommand()
            ElseIf (scmds(0) = "frame-relay" And scmds(1) = "interface-dlci" And int_type = "serial" And prompt = "(config-subif)#") Then
                ' A serial int_type at any prompt other than (config-subif)# matches neither
                ' interface-dlci branch, so cmdfnd is left alone.
                Call frame_dlci_insert()
            ElseIf (scmds(0) = "frame-relay" And scmds(1) = "interface-dlci" And int_type <> "serial") Then
                cmdfnd = False
            ElseIf (scmds(0) = "access-list") Then
                ' Access-list branches receive the complete command text, not query_rec.
                Call condfor_acclistcommand(comp_cmd_typed)
            ElseIf (scmds(0) = "ip" And scmds(1) = "access-group") Then
                Call condfor_ipaccgroup(comp_cmd_typed)
            ElseIf (scmds(0) = "no" And scmds(1) = "ip" And scmds(2) = "access-group") Then
                ' Unlike the positive form, removing an access-group passes query_rec rather than
                ' the complete command text.
                Call remove_acc_grp(query_rec)
            ElseIf (scmds(0) = "ip" And scmds(1) = "access-list" And scmds(2) = "extended") Then
                ' The prompt is set before the handler runs, so the handler already sees the
                ' named-ACL mode.
                prompt = "(config-ext-acl)#"
                Call Namedaclist_populate(query_rec)
            ElseIf (scmds(0) = "ip" And scmds(1) = "access-list" And scmds(2) = "standard") Then
                prompt = "(config-std-nacl)#"
                ' The standard named list shares the populate routine with the extended one. The
                ' prompt set just before is the only difference the handler can see.
                Call Namedaclist_populate(query_rec)
            ElseIf ((scmds(0) = "deny" Or scmds(0) = "permit") And prompt = "(config-ext-acl)#") Then
                ' deny and permit are routed by the current prompt alone. The same words go to the
                ' extended handler in (config-ext-acl)# and to the standard one in
                ' (config-std-nacl)#, and they match nothing at other prompts.
                Call Namedaclistdet_populate(query_rec)
            ElseIf ((scmds(0) = "deny" Or scmds(0) = "permit") And prompt = "(config-std-nacl)#") Then
                Call Namedstdaclistdet_populate(query_rec)
            ElseIf (scmds(0) = "ip" And scmds(1) = "nat") Then
                Call condfor_ipnatcommand()
            ElseIf (scmds(0) = "no" And scmds(1) = "ip" And scmds(2) = "nat") Then
                Call condfor_noipnatcommand()
            ElseIf (scmds(0) = "ip" And scmds(1) = "route") Then
                Call staticrouteinsert(query_rec)
            ElseIf (scmds(0) = "no" And scmds(1) = "access-list") Then
                Call del_acc_list(query_rec)
            ElseIf (scmds(0) = "no" And scmds(1) = "ip" And scmds(2) = "address" And scmds(3) <> "dhcp") Then
                ' Reached only off (config-subif)# and without a final "dhcp" word. This handler
                ' gets deviceused and interface_type instead of the command text.
                Call rout_ipremove(deviceused, interface_type)
            ElseIf (scmds(0) = "ipv6" And scmds(1) = "address" And prompt = "(config-if)#") Then
                ' The ipv6 address handler receives stripvaddr, not query_rec. The same call is
                ' made from (config-if)# and from the ":" prompt.
                Call ipv6addr_add(stripvaddr)
            ElseIf (scmds(0) = "ipv6" And scmds(1) = "address" And prompt = ":") Then
                Call ipv6addr_add(stripvaddr)
            ElseIf (scmds(0) = "ipv6" And scmds(1) = "ospf" And prompt = "(config-if)#") Then
                Call update_ipv6_ospfinfo(query_rec)
            ElseIf (scmds(0) = "ipv6" And scmds(1) = "router" And scmds(2) = "ospf") Then
                ' Here the handler runs before the prompt changes, the opposite of the ACL and
                ' DHCP pool branches.
                Call update_ipv6_ospfinfo(query_rec)
                prompt = "(config-router)#"
            ElseIf (scmds(0) = "ipv6" And scmds(1) = "rip" And prompt = "(config-if)#") Then
                Call update_ipv6_ripinfo(query_rec)
            ElseIf (scmds(0) = "ipv6" And scmds(1) = "router" And scmds(2) = "rip") Then
                Call update_ipv6_ripinfo(query_rec)
                prompt = "(config-router)#"
            ElseIf ((scmds(0) = "maximum-paths" Or scmds(0) = "timers") And prompt = "(config-router)#") Then
                ' maximum-paths and timers are accepted at any (config-router)# prompt, whichever
                ' router command opened it.
                Call update_ipv6_riprouterinfo(query_rec)
            ElseIf (scmds(0) = "ipv6" And scmds(1) = "eigrp" And prompt = "(config-if)#") Then
                Call update_ipv6_eigrpinfo(query_rec)
            ElseIf (scmds(0) = "ipv6" And scmds(1) = "router" And scmds(2) = "eigrp") Then
                Call update_ipv6_eigrpinfo(query_rec)
                prompt = "(config-router)#"
            ElseIf (scmds(0) = "router-id" And prompt = "(config-router)#") Then
                ' router-id goes to the EIGRP handler at any (config-router)# prompt.
                Call update_ipv6_eigrpinfo(query_rec)
            ElseIf (scmds(0) = "no" And scmds(1) = "shutdown" And prompt = "(config-router)#") Then
                ' query_rec is replaced by exactly "no shutdown", dropping extra words, and the
                ' new value stays in query_rec after this call.
                query_rec = scmds(0) + " " + scmds(1)
                Call update_ipv6_eigrpinfo(query_rec)
            ElseIf (scmds(0) = "ip" And scmds(1) = "dhcp" And scmds(2) = "pool") Then
                ' The pool prompt is set first so the DHCP sub-commands below are matched against
                ' it.
                prompt = "(config-dhcp)#"
                Call update_dhcp_tbl(query_rec)
            ElseIf (scmds(0) = "service" And scmds(1) = "dhcp") Then
                ' service dhcp is accepted at any prompt and shares the DHCP table handler with
                ' the pool sub-commands.
                Call update_dhcp_tbl(query_rec)
            ElseIf (scmds(0) = "domain-name" And prompt = "(config-dhcp)#") Then
                Call update_dhcp_tbl(query_rec)
            ElseIf (scmds(0) = "dns-server" And prompt = "(config-dhcp)#") Then
                Call update_dhcp_tbl(query_rec)
            ElseIf (scmds(0) = "network" And prompt = "(config-dhcp)#") Then
                Call update_dhcp_tbl(query_rec)
            ElseIf (scmds(0) = "lease" And prompt = "(config-dhcp)#") Then
                Call update_dhcp_tbl(query_rec)
            ElseIf (scmds(0) = "default-router" And prompt = "(config-dhcp)#") Then
                Call update_dhcp_tbl(query_rec)
            ElseIf (scmds(0) = "ip" And scmds(1) = "address" And scmds(2) = "dhcp") Then
                ' A subinterface never gets here, because the (config-subif)# "ip address" branch
                ' above matches first.
                Call procto_genipaddfordhcpclient()
            ElseIf (scmds(0) = "no" And scmds(1) = "ip" And scmds(2) = "address" And scmds(3) = "dhcp") Then
                ' The client address is removed by interface_type rather than by the command text.
                Call proctodeletedhcp_clientadd(interface_type)
            ElseIf (scmds(0) = "clear" And scmds(1) = "ip" And scmds(2) = "dhcp" And scmds(3) = "binding") Then
                Call procto_clear_clientadd(query_rec)
            ElseIf (scmds(0) = "debug" And scmds(1) = "ip" And scmds(2) = "rip") Then
            ElseIf (scmds(0) = "debug" And scmds(1) = "ip" And scmds(2) = "eigrp") Then
            ElseIf (scmds(0) = "neighbor" And (scmds(2) = "remote-as" Or scmds(2) = "password" Or scmds(2) = "peer-group" Or scmds(2) = "weight")) Then
                Call proc_toset_neighborconn(query_rec)
            ElseIf (scmds(0) = "neighbor" And (scmds(2) = "shutdown")) Then
                Call proc_to_disneighbor(query_rec)
            ElseIf (scmds(0) = "clear" And scmds(1) = "ip" And scmds(2) = "bgp") Then
                Call proc_to_resetneighbor(query_rec)
            ElseIf (scmds(0) = "bgp" And scmds(1) = "default" And scmds(2) = "local-preference") Then
                Call proc_to_updatebgptbl(query_rec)
            ElseIf (scmds(0) = "route-map") Then
                Call procto_update_routmaptbl(query_rec)
            ElseIf (scmds(0) = "match" Or scmds(0) = "set") And prompt <> "(config-crypto-map)#" Then
                ' The crypto-map prompt is excluded so that "set peer", "set transform-set" and
                ' "match address" in that mode reach update_crptomaptable further down.
                Call proctoupdate_routmap_match(query_rec)
            ElseIf (scmds(0) = "mpls" And scmds(1) = "ip") Then
                Call procto_update_mplstable()
            ElseIf (scmds(0) = "mpls" And scmds(1) = "label") Then
                ' "mpls ip" and "mpls label" share one table update.
                Call procto_update_mplstable()
            ElseIf (scmds(0) = "ping" And scmds(1) = "mpls") Then
                Call condtocheck_mplsping()
            ElseIf (scmds(0) = "traceroute" And scmds(1) = "mpls") Then
                Call routetrace_formpls()
            ElseIf (scmds(0) = "aaa" And scmds(1) = "new-model") Then
                Call procto_update_aaaservtable()
            ElseIf (scmds(0) = "tacacs-server" And scmds(1) = "host") Then
                Call procto_update_aaaservtable()
            ElseIf (scmds(0) = "aaa" And scmds(1) = "authentication") Then
                Call procto_update_aaaservtable()
            ElseIf (scmds(0) = "aaa" And scmds(1) = "authorization") Then
                Call procto_update_aaaservtable()
            ElseIf (scmds(0) = "username" And scmds(2) = "privilege") Then
                ' As with neighbor, the second word is the user name, so "privilege" is tested at
                ' index 2.
                Call procto_update_aaaservtable()
            ElseIf (scmds(0) = "standby" And prompt = "(config-if)#") Then
                Call procto_update_hsrptable()
            ElseIf (scmds(0) = "crypto" And scmds(1) = "isakmp" And scmds(2) = "policy") Then
                prompt = "(config-isakmp)#"
                ' The prompt is switched to (config-isakmp)# before the table update, and the
                ' authentication, encryption, hash, group and lifetime branches below match only
                ' under that prompt.
                Call update_vpn_table()
            ElseIf (scmds(0) = "crypto" And scmds(1) = "ipsec" And scmds(2) = "transform-set") Then
                prompt = "(cfg-crypto-trans)#"
                Call update_vpn_transforminfo()
            ElseIf (scmds(0) = "authentication" And prompt = "(config-isakmp)#") Then
                Call update_vpn_table()
            ElseIf (scmds(0) = "encryption" And prompt = "(config-isakmp)#") Then
                Call update_vpn_table()
            ElseIf (scmds(0) = "hash" And prompt = "(config-isakmp)#") Then
                Call update_vpn_table()
            ElseIf (scmds(0) = "group" And prompt = "(config-isakmp)#") Then
                Call update_vpn_table()
            ElseIf (scmds(0) = "lifetime" And prompt = "(config-isakmp)#") Then
                Call update_vpn_table()
            ElseIf (scmds(0) = "crypto" And scmds(1) = "isakmp" And scmds(2) = "key") Then
                ' crypto isakmp key does not depend on the prompt and does not change it.
                Call update_vpn_table()
            ElseIf (scmds(0) = "crypto" And scmds(1) = "map" And prompt = "(config)#") Then
                prompt = "(config-crypto-map)#"
                ' At (config)#, "crypto map" opens crypto-map mode first. At (config-if)# the same
                ' words update the table and leave the prompt unchanged.
                Call update_crptomaptable()
            ElseIf (scmds(0) = "crypto" And scmds(1) = "map" And prompt = "(config-if)#") Then
                Call update_crptomaptable()
            ElseIf (scmds(0) = "set" And (scmds(1) = "peer" Or scmds(1) = "transform-set") And prompt = "(config-crypto-map)#") Then
                Call update_crptomaptable()
            ElseIf (scmds(0) = "match" And scmds(1) = "address" And prompt = "(config-crypto-map)#") Then
                Call update_crptomaptable()
            ElseIf (scmds(0) = "ip" And scmds(1) = "host" And prompt = "(config)#") Then
                Call update_router_hosttable()
            ElseIf (scmds(0) = "service" And scmds(1) = "password-encryption") Then
                Call update_user_passwd_limit()
            ElseIf (scmds(0) = "service" And scmds(1) = "timestamps") Then
                ' "service timestamps" shares update_syslog_table with every logging command.
                Call update_syslog_table()
            ElseIf (scmds(0) = "no" And scmds(1) = "service" And scmds(2) = "password-encryption") Then
                Call update_user_passwd_limit()
            ElseIf (scmds(0) = "security" And scmds(1) = "passwords" And scmds(2) = "min-length") Then
                Call update_user_passwd_limit()
            ElseIf (scmds(0) = "logging") Then
                Call update_syslog_table()
            ElseIf (scmds(0) = "ipv6" And scmds(1) = "route") Then
                Call update_ipv6_staticroutetable()
            ' After "no", ipv6 is matched by the placeholder <ipv6> (a keyword would make "no ip"
            ' ambiguous), which leaves its word slot empty.
            ElseIf (scmds(0) = "no" And scmds(1) = "" And scmds(2) = "route") Then
                Call remove_ipv6_staticroutetable()
            ElseIf (scmds(0) = "ntp" And (scmds(1) = "master" Or scmds(1) = "server")) Then
                Call update_ntp_details()
            ElseIf (scmds(0) = "no" And scmds(1) = "security" And scmds(2) = "passwords" And scmds(3) = "min-length") Then
                ' The "no" form of the minimum-length rule shares update_user_passwd_limit with
                ' the positive form and with both forms of password-encryption.
                Call update_user_passwd_limit()
            End If
    End Sub
End Module
