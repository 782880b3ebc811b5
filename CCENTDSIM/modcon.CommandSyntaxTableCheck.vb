' Checks one user-typed command argument against the placeholder it stands for, such as an
' address, a numeric range, a keyword or a name. syntaxtblecheck reads tblevalsyntax through the
' shared OleDb connection con. Only when a row's second column equals the placeholder does it
' branch on the placeholder text, either to an inline range or keyword test or to a helper
' elsewhere in modcon. For many placeholders an accepted value is appended to the shared
' routvalues array at index rval, which then advances, so callers must check arguments in the
' order the command gives them. If no row matches, the Boolean result is never assigned and the
' function returns False.
Imports System.Data.OleDb

Partial Module modcon

#Region "functions to check syntaxes of commands in the command syntax table"

    ''' <summary>
    ''' function to check syntaxes in table with the value given by the user;
    ''' </summary>
    ''' <remarks>The name of the syntax in the command syntax table is passed and also the value given by 
    ''' the user for the command is also passed. Then, according to the syntax name the value given is
    ''' checked to be whether correct or wrong. If correct it is returned as true to the calling procedure.</remarks>
    Public Function syntaxtblecheck(ByVal tmpvalue As String, ByVal cmndvalue As String) As Boolean

        ' The whole syntax table is read again on every call, so con must already be open when
        ' this runs. tmpvalue is the placeholder text as it appears in the table, and cmndvalue is
        ' the raw string the user typed for it.
        Dim cmdselsntx As New OleDbCommand("select * from tblevalsyntax", con)
        ' The reader is created before the Try, so the Finally below always has a live reader to
        ' close.
        Dim drselsntx As OleDbDataReader = cmdselsntx.ExecuteReader
        ' Every Exit Function inside the loop leaves through this Try. That is why the reader's
        ' cleanup can sit in one place instead of in each Case.
        Try
        ' Scratch holder for a helper's verdict. The function's own return value is set separately
        ' by assigning to syntaxtblecheck.
        Dim check As Boolean
        ' Rows are scanned in table order. Most cases return on their first matching row. Cases
        ' that use Continue While, or that have no Exit Function, let the scan go on to later
        ' rows.
        While drselsntx.Read
            ' Only column 1 of the row is compared, and only rows whose value there equals
            ' tmpvalue reach the Select. The Select then branches on tmpvalue itself, so the row
            ' decides only whether checking happens, not which check runs.
            If drselsntx(1) = tmpvalue Then
                ' Each Case label must match the placeholder text stored in the table. A
                ' placeholder that matches a row but has no Case here leaves the result unset, and
                ' the scan moves on.
                Select Case tmpvalue
                    Case "<A.B.C.D>"
                        ' The dotted-address validator receives the placeholder as well as the
                        ' typed value.
                        check = ValidateIPAddandMask(tmpvalue, cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                            ' An accepted address is recorded at the current slot, and the slot
                            ' then advances. For example, with rval = 2 the address lands in
                            ' routvalues(2) and rval becomes 3, ready for the next recorded
                            ' argument.
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                        Else
                            syntaxtblecheck = False
                        End If
                        ' Both outcomes return at once, so a rejected address gives False without
                        ' looking at further rows.
                        Exit Function
                    Case "<ipv6-prefix/prefixlength>"
                        syntaxtblecheck = False
                        ' This call's verdict is not taken from a return value. It is read from
                        ' the shared stripvaddr, so the test below relies on the helper leaving
                        ' stripvaddr non-empty for an accepted prefix and empty for a rejected
                        ' one.
                        validate_ipv6addresses(cmndvalue)
                        If stripvaddr <> "" Then
                            syntaxtblecheck = True
                        Else
                            syntaxtblecheck = False

                        End If
                        Exit Function
                    Case "<ipv6-address>"
                        ' Unlike the prefix case above, this validator reports through its Boolean
                        ' return value.
                        check = validate_ipv6add_forpingcommand(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        Else
                            syntaxtblecheck = False
                        End If
                        Exit Function
                    Case "<ipv6>"
                        syntaxtblecheck = False
                        ' Both sides are upper-cased and compared in text mode, so ipv6, IPv6 and
                        ' IPV6 all pass. The typed spelling goes into the shared cmndvalue1, not
                        ' into routvalues.
                        If StrComp(UCase(cmndvalue), UCase("ipv6"), CompareMethod.Text) = 0 Then
                            syntaxtblecheck = True
                            cmndvalue1 = cmndvalue
                        End If
                        Exit Function
                    ' Four placeholders share one host-address validator, so any change to
                    ' validate_ipv6aclhostadd changes what all four accept.
                    Case "<ipv6-aclhost-address>", "<ipv6-defgateway>", "<ipv6-nexthopadd>", "<ipv6_address>"
                        check = validate_ipv6aclhostadd(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        Else
                            syntaxtblecheck = False
                        End If
                        Exit Function
                    Case "<WORD>", "<list_name>"
                        check = False
                        syntaxtblecheck = False
                        ' The helper is told which of the two placeholders is being checked, along
                        ' with the value.
                        check = validate_alphanumericchar(tmpvalue, cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<Pool_Name>", "<peer-group-name>"
                        ' Pool names and peer-group names go through the same condition helper and
                        ' are not recorded here.
                        check = condfor_poolnameand_peergroupcommand(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        Else
                            syntaxtblecheck = False
                        End If
                        Exit Function
                    Case "<Domain_Name>"
                        ' Domain names have their own condition helper. Its Boolean is copied
                        ' straight into the result.
                        check = condfor_domainnamecommand(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        Else
                            syntaxtblecheck = False
                        End If
                        Exit Function
                    Case "<WORD1>", "<map-tag>"
                        ' <WORD1> and <map-tag> share one helper, distinct from the one used for
                        ' <WORD>.
                        check = condfor_maptagandword1(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        Else
                            syntaxtblecheck = False
                        End If
                        Exit Function
                    Case "<LINE>"
                        ' Line text is judged entirely by condfor_LINEcommand. This function adds
                        ' no further test.
                        check = condfor_LINEcommand(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        Else
                            syntaxtblecheck = False
                        End If
                        Exit Function
                    Case "<BANNER>"
                        ' Banner text is judged entirely by condfor_bannercommand. Like most
                        ' helper-backed cases here, it returns on both outcomes.
                        check = condfor_bannercommand(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        Else
                            syntaxtblecheck = False
                        End If
                        Exit Function
                    Case "<NUMBER>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' cmndvalue is a String, so this comparison converts it to a number.
                            ' Only a value numerically equal to 1200 is accepted and recorded:
                            ' 1200 passes and 1201 fails.
                            If cmndvalue = 1200 Then
                                routvalues(rval) = cmndvalue
                                rval += 1
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<NUMBER1>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 1 through 64 inclusive, so 64 passes and 65 fails. Nothing
                            ' is recorded in routvalues for this placeholder.
                            If CInt(cmndvalue) >= 1 And CInt(cmndvalue) <= 64 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<Metric>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 0 through 4294967295, the largest unsigned 32-bit value. The
                            ' typed string is converted implicitly for the comparison, so
                            ' 4294967296 fails.
                            If cmndvalue >= 0 And cmndvalue <= 4294967295 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<Delay>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Same bounds as <Metric>, and likewise not recorded.
                            If cmndvalue >= 0 And cmndvalue <= 4294967295 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<MTU>", "<Bandwidth1>"
                        ' Both placeholders use the mtub key. Across this Select, the key string
                        ' is the only thing that differs between calls to
                        ' condfor_loadandreliability.
                        check = condfor_loadandreliability("mtub", cmndvalue)
                        syntaxtblecheck = False
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            ' Continue While resumes the row scan instead of returning. A later
                            ' row with the same name runs this same check again; if there is none,
                            ' the loop ends and the False set above is returned.
                            Continue While
                        End If
                    Case "<Load>"
                        ' The load key is also used by <Dist_Metric> further down, so the two
                        ' placeholders accept the same values.
                        check = condfor_loadandreliability("load", cmndvalue)
                        syntaxtblecheck = False
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<Reliability>"
                        ' The reliability key is passed to the same shared range helper used for
                        ' MTU, load and VLAN values.
                        check = condfor_loadandreliability("reliability", cmndvalue)
                        syntaxtblecheck = False
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<SECONDS>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' The test is strictly below 3600: 3599 passes and is recorded, while
                            ' 3600 fails. Any lower limit comes only from condtocheck_numeric.
                            If cmndvalue < 3600 Then
                                routvalues(rval) = cmndvalue
                                rval += 1
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<SECONDS1>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Same bound as <SECONDS>, but the value is not added to routvalues.
                            If cmndvalue < 3600 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<MINUTES>"
                        syntaxtblecheck = False
                        ' Minutes are judged by their own helper. A failure continues the scan
                        ' rather than returning.
                        check = condfor_minutes(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<PPP/HDLC>"
                        syntaxtblecheck = False
                        ' The encapsulation keyword is checked by condfor_ppphdlc. The result is
                        ' False unless a matching row's check succeeds.
                        check = condfor_ppphdlc(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<ANUM>", "<AGROUP>"
                        syntaxtblecheck = False
                        ' condfor_accnum serves both placeholder pairs. The anumg key here and the
                        ' anum1g key below are the only difference between the two calls.
                        check = condfor_accnum(cmndvalue, "anumg")
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<ANUM1>", "<AGROUP1>"
                        syntaxtblecheck = False
                        check = condfor_accnum(cmndvalue, "anum1g")
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<PROT_TYPE>"
                        syntaxtblecheck = False
                        ' protocolcheckfor_acclist handles three access-list fields. The prottype,
                        ' oprtr and protoport keys passed to it are the only difference between
                        ' the calls.
                        check = protocolcheckfor_acclist(cmndvalue, "prottype")
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<OPRTR>"
                        syntaxtblecheck = False
                        check = protocolcheckfor_acclist(cmndvalue, "oprtr")
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<PROTOCOL_PORT>"
                        syntaxtblecheck = False
                        check = protocolcheckfor_acclist(cmndvalue, "protoport")
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<PROTOCOL_PNUM>", "<weight>", "<sequence-number>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 0 through 65535 inclusive, for all three placeholders in
                            ' this Case. For example, 65536 fails.
                            If cmndvalue >= 0 And cmndvalue <= 65535 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<PERMIT/DENY>"
                        syntaxtblecheck = False
                        ' Text-mode comparison makes the keyword case-insensitive, so PERMIT and
                        ' Deny pass. The value is recorded exactly as typed.
                        If StrComp(cmndvalue, "permit", CompareMethod.Text) = 0 Or _
                        StrComp(cmndvalue, "deny", CompareMethod.Text) = 0 Then
                            routvalues(rval) = cmndvalue
                            rval += 1
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<vlan-membership>"
                        syntaxtblecheck = False
                        ' Only the literal vlan-membership is accepted, in any letter case, and it
                        ' is recorded as typed.
                        If StrComp(cmndvalue, "vlan-membership", CompareMethod.Text) = 0 Then
                            routvalues(rval) = cmndvalue
                            rval += 1
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<AGNUM>"
                        syntaxtblecheck = False
                        ' Access-group numbers are judged by condfor_agnum. A failure lets the
                        ' scan continue.
                        check = condfor_agnum(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<TELNET_ID>"
                        syntaxtblecheck = False
                        ' Telnet identifiers are judged by condfor_telnetid, with the same
                        ' continue-on-failure pattern.
                        check = condfor_telnetid(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<Dist_Metric>"
                        syntaxtblecheck = False
                        ' Reuses the load key of the <Load> case, so a distance metric is held to
                        ' the same limits as a load value.
                        check = condfor_loadandreliability("load", cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<VLAN_NUM>"
                        syntaxtblecheck = False
                        ' The vlannum key here and the vlanid key below select two separate VLAN
                        ' rules in the shared range helper.
                        check = condfor_loadandreliability("vlannum", cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<vlan-id>"
                        syntaxtblecheck = False
                        check = condfor_loadandreliability("vlanid", cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<vlan-range>"
                        syntaxtblecheck = False
                        ' Ranges of VLANs have their own helper, apart from the single-VLAN keys
                        ' above.
                        check = condfor_vlanrangechecking(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<SPEED>"
                        syntaxtblecheck = False
                        ' Passes only if condtocheck_alphabetic accepts the text and the text is
                        ' then exactly 10 or 100, or auto in any letter case. The numeric options
                        ' are compared as strings, so 010 fails.
                        If condtocheck_alphabetic(cmndvalue) = True Then
                            If cmndvalue = "10" Or _
                            cmndvalue = "100" Or _
                            StrComp(cmndvalue, "auto", CompareMethod.Text) = 0 Then
                                routvalues(rval) = cmndvalue
                                rval += 1
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<PNUM>"
                        syntaxtblecheck = False
                        ' The two port-number forms use separate helpers, condfor_portnumcheck and
                        ' condfor_portnumcheck1.
                        check = condfor_portnumcheck(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<PNUM1>"
                        syntaxtblecheck = False
                        check = condfor_portnumcheck1(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<DUPLEX_TYPE>"
                        syntaxtblecheck = False
                        ' Duplex keywords are judged by condfor_duplextypecheck. A failure
                        ' continues the scan.
                        check = condfor_duplextypecheck(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<HH:MM:SS>"
                        syntaxtblecheck = False
                        ' The HH:MM:SS layout is parsed by condfor_timeformatcheck. This function
                        ' adds no test of its own.
                        check = condfor_timeformatcheck(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<DAY>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 1 through 31, so 0 and 32 fail and 31 passes and is
                            ' recorded. The month is not consulted.
                            If cmndvalue >= 1 And cmndvalue <= 31 Then
                                routvalues(rval) = cmndvalue
                                rval += 1
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<MONTH>"
                        syntaxtblecheck = False
                        ' condfor_monthyearcheck also serves <YEAR>, <AREA_ID>, <Cost>, <AUT_SYS>
                        ' and <AUT_SYSNUM>. The key string is the only difference between those
                        ' calls.
                        check = condfor_monthyearcheck(cmndvalue, "month")
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<YEAR>"
                        syntaxtblecheck = False
                        check = condfor_monthyearcheck(cmndvalue, "year")
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<MAC_ADDR>"
                        syntaxtblecheck = False
                        ' MAC addresses are judged by condfor_macaddr. A failure continues the
                        ' scan.
                        check = condfor_macaddr(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<VIOLAT_MODE>"
                        syntaxtblecheck = False
                        ' Accepts shutdown, restrict or protect in any letter case. This case has
                        ' no Exit Function, so control leaves the Select and the scan goes on. A
                        ' later row with the same name would run the case again and record the
                        ' value a second time.
                        If StrComp(cmndvalue, "shutdown", CompareMethod.Text) = 0 Or _
                        StrComp(cmndvalue, "restrict", CompareMethod.Text) = 0 Or _
                        StrComp(cmndvalue, "protect", CompareMethod.Text) = 0 Then
                            routvalues(rval) = cmndvalue
                            rval += 1
                            syntaxtblecheck = True
                        End If
                    Case "<MAX_MACADD>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 1 through 132 inclusive and records the value.
                            If cmndvalue >= 1 And cmndvalue <= 132 Then
                                routvalues(rval) = cmndvalue
                                rval += 1
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<AREA_ID>"
                        syntaxtblecheck = False
                        check = condfor_monthyearcheck(cmndvalue, "areaid")
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<PROC_ID>"
                        syntaxtblecheck = False
                        ' Plain string equality, so only the text 1 passes and 01 fails. As with
                        ' <VIOLAT_MODE>, there is no Exit Function, so the scan continues with the
                        ' result already set.
                        If cmndvalue = "1" Then
                            routvalues(rval) = cmndvalue
                            rval += 1
                            syntaxtblecheck = True
                        End If
                    Case "<PROC_ID1>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 0 through 65535 without recording, the same range as
                            ' <AS_NUMBER> below.
                            If cmndvalue >= 0 And cmndvalue <= 65535 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<AS_NUMBER>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 0 And cmndvalue <= 65535 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<local_preference>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Same 0 through 4294967295 bound as <Metric>.
                            If cmndvalue >= 0 And cmndvalue <= 4294967295 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<Cost>", "<isakmp_priority>", "<seq_num>"
                        syntaxtblecheck = False
                        ' Three placeholders share the cost key of condfor_monthyearcheck, so they
                        ' accept identical values.
                        check = condfor_monthyearcheck(cmndvalue, "cost")
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<HELLO_TIME>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 1 through 10 inclusive.
                            If cmndvalue >= 1 And cmndvalue <= 10 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<Port_Priority>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 0 through 255 inclusive.
                            If cmndvalue >= 0 And cmndvalue <= 255 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<Forward_Time>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 10 through 200 inclusive.
                            If cmndvalue >= 10 And cmndvalue <= 200 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<Max_Age>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 6 through 200 inclusive, a lower floor than <Forward_Time>.
                            If cmndvalue >= 6 And cmndvalue <= 200 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<Diameter>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 2 through 7 inclusive.
                            If cmndvalue >= 2 And cmndvalue <= 7 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<Switch_Priority>"
                        syntaxtblecheck = False
                        ' Switch priority is judged entirely by condfor_switchpriority.
                        check = condfor_switchpriority(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<CLOCK_RATE>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 300 through 8000000 inclusive and records the value. For
                            ' example, 299 fails and 8000000 passes.
                            If cmndvalue >= 300 And cmndvalue <= 8000000 Then
                                routvalues(rval) = cmndvalue
                                rval += 1
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<BANDWIDTH>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 0 through 44736 inclusive and records the value.
                            If cmndvalue >= 0 And cmndvalue <= 44736 Then
                                routvalues(rval) = cmndvalue
                                rval += 1
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<LMI_TYPE>"
                        syntaxtblecheck = False
                        ' Accepts cisco, ansi or q933a in any letter case and records the value as
                        ' typed.
                        If StrComp(cmndvalue, "cisco", CompareMethod.Text) = 0 Or _
                        StrComp(cmndvalue, "ansi", CompareMethod.Text) = 0 Or _
                        StrComp(cmndvalue, "q933a", CompareMethod.Text) = 0 Then
                            routvalues(rval) = cmndvalue
                            rval += 1
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<PROTOCOL_NAME>"
                        syntaxtblecheck = False
                        ' Accepts only ip, in any letter case.
                        If StrComp(cmndvalue, "ip", CompareMethod.Text) = 0 Then
                            routvalues(rval) = cmndvalue
                            rval += 1
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<DLCI_NUM>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 16 through 1007 inclusive: 15 and 1008 fail, and 16 passes
                            ' and is recorded.
                            If cmndvalue >= 16 And cmndvalue <= 1007 Then
                                routvalues(rval) = cmndvalue
                                rval += 1
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<PORT_NUMBER>.<SUBINT_NUM>"
                        syntaxtblecheck = False
                        ' Each interface-numbering layout named in these Case labels, such as
                        ' slot/port.subinterface, has its own parser.
                        check = portnumdotsubintnum(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<PORT_NUMBER>"
                        syntaxtblecheck = False
                        check = portnumchecking(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<SLOT_NUMBER>/<PORT_NUMBER>"
                        syntaxtblecheck = False
                        check = slotnumportnumchecking(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<SLOT_NUMBER>/<PORT_NUMBER>.<SUBINT_NUM>"
                        syntaxtblecheck = False
                        check = slotnumslashportnumdotsubintnum(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<SWITCH_TYPE>"
                        syntaxtblecheck = False
                        ' Switch types are judged by condto_switchtype. Both outcomes return at
                        ' once.
                        check = condto_switchtype(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<SPID_NUM>"
                        syntaxtblecheck = False
                        ' Only the length is tested. Up to nine characters of any kind are
                        ' accepted and recorded, and a ten-character value fails.
                        If Len(cmndvalue) < 10 Then
                            routvalues(rval) = cmndvalue
                            rval += 1
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<DEST_PHONE>"
                        syntaxtblecheck = False
                        ' No Exit Function follows, so after this check the scan continues over
                        ' the remaining rows with the result already set.
                        check = checkphonenumindialermap(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                    Case "<BROADCAST>"
                        syntaxtblecheck = False
                        ' StrComp without a CompareMethod argument follows the Option Compare
                        ' setting, unlike the neighbouring cases that force text mode, so letter
                        ' case may matter here.
                        If StrComp(cmndvalue, "broadcast") = 0 Then
                            syntaxtblecheck = True

                            routvalues(rval) = cmndvalue
                            rval += 1
                        End If
                        Exit Function

                    Case "<D_LIST_NUM>"
                        syntaxtblecheck = False
                        ' The dialer list, permit/deny and dialer group placeholders each use
                        ' their own helper and return on both outcomes.
                        check = checkfor_dialerlist(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<PERMIT_DENY>"
                        syntaxtblecheck = False
                        check = checkfor_permitdeny(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<D_GROUP_NUM>"
                        syntaxtblecheck = False
                        check = checkfor_dialergroupnum(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<LOOPBACK_NUM>"
                        syntaxtblecheck = False
                        ' Loopback numbers are judged by condfor_loopback.
                        check = condfor_loopback(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<AUT_SYS>"
                        syntaxtblecheck = False
                        ' The autosys key here and the autosysnum key below are the two remaining
                        ' uses of condfor_monthyearcheck.
                        check = condfor_monthyearcheck(cmndvalue, "autosys")
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function


                    Case "<AUT_SYSNUM>"
                        syntaxtblecheck = False
                        check = condfor_monthyearcheck(cmndvalue, "autosysnum")
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function

                    Case "<dotlq>"
                        syntaxtblecheck = False
                        ' The dotlq placeholder is judged by condfor_dot1q.
                        check = condfor_dot1q(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function

                    Case "<SLOT_NUMBER1>/<PORT_NUMBER1>.<SUBINT_NUM1>"
                        syntaxtblecheck = False
                        ' The 1-suffixed slot/port forms have their own helpers, separate from the
                        ' unsuffixed forms above.
                        check = condfor_slotnumslashportnumdotsubintnum(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function

                    Case "<SLOT_NUMBER1>/<PORT_NUMBER1>"
                        syntaxtblecheck = False
                        check = checkcondfor_slotnum1byportnum1(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<PORT1>"
                        syntaxtblecheck = False
                        check = checkport1_fornat(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<group-number>"
                        syntaxtblecheck = False
                        ' HSRP group number and priority are each judged by a dedicated helper.
                        check = checkfor_hsrpgrpounumber(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<priority>"
                        syntaxtblecheck = False
                        check = checkfor_hsrppriority(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<method_list>"
                        syntaxtblecheck = False
                        ' Accepts tacacs+ or radius in any letter case and records the value as
                        ' typed.
                        If StrComp(cmndvalue, "tacacs+", CompareMethod.Text) = 0 Or _
                        StrComp(cmndvalue, "radius", CompareMethod.Text) = 0 Then
                            routvalues(rval) = cmndvalue
                            rval += 1
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<method_list>"
                        syntaxtblecheck = False
                        If StrComp(cmndvalue, "tacacs+", CompareMethod.Text) = 0 Then
                            routvalues(rval) = cmndvalue
                            rval += 1
                            syntaxtblecheck = True
                        End If
                        Exit Function
                    Case "<LEVEL>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 0 through 15 inclusive.
                            If cmndvalue >= 0 And cmndvalue <= 15 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<isakmp_authentication>"
                        syntaxtblecheck = False
                        ' Six placeholders share isakmp_policycheck. Each passes a different key,
                        ' and any failure continues the scan.
                        check = isakmp_policycheck(cmndvalue, "authentication")
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<isakmp_encryption>"
                        syntaxtblecheck = False
                        check = isakmp_policycheck(cmndvalue, "encryption")
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<isakmp_hash>"
                        syntaxtblecheck = False
                        check = isakmp_policycheck(cmndvalue, "hash")
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<isakmp_group>"
                        syntaxtblecheck = False
                        check = isakmp_policycheck(cmndvalue, "group")
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<encryption_method>"
                        syntaxtblecheck = False
                        check = isakmp_policycheck(cmndvalue, "encryption_method")
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<authentication_method>"
                        syntaxtblecheck = False
                        check = isakmp_policycheck(cmndvalue, "authentication_method")
                        If check = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<transform-set-name>", "<map_name>", "<acl-num>"
                        syntaxtblecheck = False
                        ' IsAlphaNum alone decides the three name placeholders in this Case.
                        If IsAlphaNum(cmndvalue) = True Then
                            syntaxtblecheck = True
                            Exit Function
                        Else
                            Continue While
                        End If
                    Case "<lifetime-seconds>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 60 through 86400 inclusive.
                            If cmndvalue >= 60 And cmndvalue <= 86400 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                    Case "<min-passwd-length>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' On success the function returns at once. On failure there is no Exit
                            ' Function, so control leaves the Select and the scan continues with
                            ' False as the result.
                            If cmndvalue >= 0 And cmndvalue <= 16 Then
                                syntaxtblecheck = True
                                Exit Function
                            End If
                        End If
                    Case "<trap_level>"
                        syntaxtblecheck = False
                        ' The syslog trap level, facility type and timestamp type each have a
                        ' dedicated condition helper.
                        check = condfor_syslogserverlevel(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function

                    Case "<facility_type>"
                        syntaxtblecheck = False
                        check = condfor_syslogsfacilitytype(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function

                    Case "<type>"
                        syntaxtblecheck = False
                        check = condfor_syslogstimestamp(cmndvalue)
                        If check = True Then
                            syntaxtblecheck = True
                        End If
                        Exit Function

                    Case "<stratum-number>"
                        syntaxtblecheck = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 1 through 15 inclusive. For example, 0 and 16 fail.
                            If cmndvalue >= 1 And cmndvalue <= 15 Then
                                syntaxtblecheck = True
                            End If
                        End If
                        Exit Function
                End Select
            End If
        End While
        ' Runs whether a branch has left the function or every row has been read.
        Finally
        ' Closing here, rather than inside each Case, means the many Exit Function branches need
        ' no cleanup of their own.
        drselsntx.Close()
        End Try
    End Function
#End Region
End Module
