Imports System.Data.OleDb
Imports System.Text.RegularExpressions

Partial Module modcon

    Private Function condfor_syslogstimestamp(ByVal strtmpvalue As String) As Boolean
        ' StrComp without a compare argument follows Option Compare, unlike the vbTextCompare
        ' checks elsewhere.
        If StrComp(strtmpvalue, "debug") = 0 Or StrComp(strtmpvalue, "log") = 0 Then
            condfor_syslogstimestamp = True
        End If
    End Function

    Private Function condfor_syslogsfacilitytype(ByVal strtmpvalue As String) As Boolean
        If StrComp(strtmpvalue, "local0") = 0 Or StrComp(strtmpvalue, "local1") = 0 Or StrComp(strtmpvalue, "local2") = 0 Or StrComp(strtmpvalue, "local3") = 0 Or StrComp(strtmpvalue, "local4") = 0 Or StrComp(strtmpvalue, "local5") = 0 Or StrComp(strtmpvalue, "local6") = 0 Or StrComp(strtmpvalue, "local7") = 0 Then
            condfor_syslogsfacilitytype = True
        End If
    End Function

    Private Function condfor_syslogserverlevel(ByVal strtmpvalue As String) As Boolean
        If StrComp(strtmpvalue, "emergency") = 0 Or StrComp(strtmpvalue, "alert") = 0 Or StrComp(strtmpvalue, "critical") = 0 Or StrComp(strtmpvalue, "error") = 0 Or StrComp(strtmpvalue, "warning") = 0 Or StrComp(strtmpvalue, "notice") = 0 Or StrComp(strtmpvalue, "informational") = 0 Or StrComp(strtmpvalue, "debug") = 0 Then
            condfor_syslogserverlevel = True
        End If
    End Function

    Private Function validate_ipv6aclhostadd(ByVal cmndvalue As String) As Boolean
        Dim strv As String
        Dim validate_ipv6 As Boolean
        Dim arrstrv() As String
        strv = cmndvalue
        arrstrv = Split(cmndvalue, "/")
        ' A "/" prefix length means this is not a host address, so the host form is refused.
        If UBound(arrstrv) > 0 Then
            validate_ipv6 = False
        ElseIf UBound(arrstrv) = 0 Then
            validate_ipv6 = checkforipv6aclhostadd(cmndvalue)
        End If

        ' Any address the host check refuses, including one with a prefix length, is passed on to
        ' checkforloopbackaddr.
        If validate_ipv6 = False Then
            validate_ipv6 = checkforloopbackaddr(cmndvalue)
        End If
        validate_ipv6aclhostadd = validate_ipv6
    End Function

    Private Function checkforipv6aclhostadd(ByVal strv As String) As Boolean
        Dim arrstrv() As String
        Dim chkstr As String
        Dim removeporton, i, occ As Integer
        Dim arrstrvresult() As String
        Dim strvtmp, section As String
        Dim blnvalid As Boolean

        strvtmp = strv
        removeporton = 0
        occ = 0
        Dim strresult() As String
        Dim isnumger As Integer
        ' Counts the "::" runs and keeps the position of the last one, measured from the text
        ' after the previous run. For "2001:db8::1" the only run sits at 9, so removeporton = 9
        ' and occ = 1.
        Do While (InStr(1, strvtmp, "::", vbBinaryCompare)) <> 0
            removeporton = InStr(1, strvtmp, "::", vbTextCompare)
            strvtmp = Mid(strvtmp, removeporton + 2)
            occ = occ + 1
        Loop

        ' The compressed form is taken only with exactly one "::", at least four characters before
        ' it and more than six in all. Anything else, including no "::", must be the full
        ' eight-group form.
        If removeporton > 4 And Len(strv) > 6 And occ = 1 Then
            ' The halves are rejoined with a single ":" so the groups can be counted.
            ' "2001:db8::1" becomes "2001:db8:1", and a trailing "::" keeps only the left half.
            strresult = Split(strv, "::", , vbBinaryCompare)
            If strresult(1) <> "" Then
                section = strresult(0) & ":" & strresult(1)
            Else
                section = strresult(0)
            End If

            arrstrv = Split(section, ":")

            ' After collapsing there must be 2 to 7 groups, because "::" has to stand for at least
            ' one group.
            If UBound(arrstrv) > 0 And UBound(arrstrv) <= 6 Then
                blnvalid = checkforipv6_hexenry(section)
            Else
                blnvalid = False
            End If
        Else
            'split the  string again into array and find the first field like 00FF as 4 paces   
            arrstrv = Split(strv, ":")

            'each section of sting shud be valid 
            'each section shud terminate wit : but no iteration shud happen after the last section 
            'compare every section w/ [a-f][A-F][0-9]
            If UBound(arrstrv) > 0 And UBound(arrstrv) = 7 Then

                ' The first group must be exactly four characters and start with 2-9, a-e or A-E.
                isnumger = Len(arrstrv(0))
                chkstr = Left(arrstrv(0), 1)
                blnvalid = (chkstr Like "[2-9 a-e A-E]") And isnumger = 4

                If blnvalid = True And isnumger = 4 Then
                    For i = 0 To UBound(arrstrv)
                        section = arrstrv(i)
                        removeporton = Len(section)
                        If removeporton > 0 And removeporton <= 4 Then
                            'reach each position in the section 
                            For isnumger = 1 To removeporton
                                chkstr = Left(section, 1)
                                blnvalid = chkstr Like "[a-f 0-9 A-F]"
                                If blnvalid = False Then
                                    'goto to next section 
                                    Exit For
                                End If
                                section = Right(section, Len(section) - 1)
                            Next isnumger
                            If blnvalid = False Then
                                Exit For
                            End If

                        Else
                            'this section has more than four hex value 
                            blnvalid = False
                            Exit For
                        End If
                    Next
                End If
            End If

        End If

        If (blnvalid = True) Then
            checkforipv6aclhostadd = True
        Else
            checkforipv6aclhostadd = False
        End If
    End Function

    Private Function IsAlphaNum(ByVal strInputText As String) As Boolean
        Dim bAns As Boolean = False
        ' Only ASCII letters and digits match, at least one, so an empty string fails.
        Dim pattern As String = "^[a-zA-Z0-9]+$"
        If (Regex.IsMatch(strInputText, pattern)) Then
            ' match 
            bAns = True
        Else
            ' no match 
            bAns = False
        End If
        Return bAns 'whether TRUE or FALSE 
    End Function

    Private Function checkport1_fornat(ByVal cmndvalue As String) As Boolean
        'check if commmand like fastethernet 0/0 is present in DB based on the provided HW 
        'for like interface ethernet 1/1 there are no sub interfaces 
        Dim oledbcmd As OleDb.OleDbCommand
        Dim strcheckpath As Boolean = False
        Dim cmndvaluearray() As String
        Dim oledbcmdret As OleDb.OleDbDataReader
        Dim tmppos As Integer
        Dim strtmpvalue As String
        Dim varslot As String
        Dim strtmpvarslot As String = ""
        Dim varint As Integer = 0
        Dim strtmpint As String = ""
        Dim varintname As String = ""

        'InStr can Select Char Sets and find the Position of a Char in a String "ABCDEFG"
        'Instr(1, "ABCDEFG", "EFG") will return 5

        If scmds(0) = "ipv6" Then
            ' The interface keyword is token 3 after "ipv6", token 4 for "no", empty, "route", and
            ' token 7 otherwise. scmds must be long enough for the chosen index.
            interface_type = scmds(3) & cmndvalue
        ElseIf scmds(0) = "no" And scmds(1) = "" And scmds(2) = "route" Then
            interface_type = scmds(4) & cmndvalue
        Else
            interface_type = scmds(7) & cmndvalue
        End If

        oledbcmd = New OleDb.OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", con)
        ' Nothing is replaced by an empty string so the parameter always has a value. The query
        ' returns every interface name stored for deviceused.
        oledbcmd.Parameters.AddWithValue("?", If(deviceused, ""))
        oledbcmdret = oledbcmd.ExecuteReader
        Do While oledbcmdret.Read = True
            'interface should be present and slot n port have to checked and set for 
            'only fast and gig interface 
            strtmpvarslot = oledbcmdret.Item(1)
            ' WAN rows need the "WAN Slot <slot>/<name><port>" shape. If the input has no slash,
            ' interface_type keeps whatever it held before for this row.
            varint = InStr(oledbcmdret.Item(1), "WAN Slot", vbBinaryCompare)
            cmndvaluearray = Split(cmndvalue, "/")
            'cmndvaluearray(0) = slot or module num 
            'cmndvalue = slot_numslash_portnum

            If scmds(0) = "ipv6" Then
                int_port = scmds(3) & cmndvaluearray(0)
                varintname = scmds(3)
            ElseIf scmds(0) = "no" And scmds(1) = "" And scmds(2) = "route" Then
                int_port = scmds(4) & cmndvaluearray(0)
                varintname = scmds(4)
            Else
                int_port = scmds(7) & cmndvaluearray(0)
                varintname = scmds(7)
            End If

            If varint > 0 Then
                If UBound(cmndvaluearray) > 0 Then
                    varslot = "WAN Slot " & cmndvaluearray(0)
                    interface_type = varslot & "/" & varintname & cmndvaluearray(1)
                End If
            Else
                ' A row whose name has a slash is compared as "<name><slot>/<port>", e.g.
                ' "fastethernet0/1". Otherwise only "<name><slot>" is compared. The comparison
                ' ignores case.
                tmppos = InStr(oledbcmdret.Item(1), "/", vbBinaryCompare)
                If tmppos > 0 Then
                    If UBound(cmndvaluearray) > 0 Then
                        varslot = int_port & "/" & cmndvaluearray(1)
                        interface_type = varslot
                    End If
                Else
                    varslot = int_port
                    interface_type = varslot
                End If
            End If

            ' interface_type is left holding the last name built, whether or not a row matched.
            ' With no match the function returns False.
            If StrComp(oledbcmdret.Item(1), interface_type, vbTextCompare) = 0 Then
                checkport1_fornat = True
                Exit Do
            End If
        Loop

        oledbcmdret.Close()

    End Function

    Private Function checkfor_hsrpgrpounumber(ByVal cmndvalue As String) As Boolean

        ' check the value is number and between 0 and 255 
        checkfor_hsrpgrpounumber = False
        If (condtocheck_numeric(cmndvalue) = True) Then
            'value is numeric
            If CDbl(cmndvalue) >= 0 And CDbl(cmndvalue) <= 255 Then
                checkfor_hsrpgrpounumber = True
            End If
        End If
    End Function

    Private Function isakmp_policycheck(ByVal cmndvalue As String, ByVal strtmpval As String) As Boolean
        Dim returnvalis As Boolean

        returnvalis = False
        ' Keywords are compared case-insensitively. Any other strtmpval returns False.
        If strtmpval = "authentication" Then
            If StrComp(cmndvalue, "crack", vbTextCompare) = 0 Or StrComp(cmndvalue, "pre-share", vbTextCompare) = 0 Or StrComp(cmndvalue, "rsa-sig", vbTextCompare) = 0 Then
                returnvalis = True
            End If
        ElseIf strtmpval = "encryption" Then
            If StrComp(cmndvalue, "aes", vbTextCompare) = 0 Or StrComp(cmndvalue, "aes-192", vbTextCompare) = 0 Or StrComp(cmndvalue, "aes-256", vbTextCompare) = 0 Or StrComp(cmndvalue, "des", vbTextCompare) = 0 Or StrComp(cmndvalue, "3des", vbTextCompare) = 0 Then
                returnvalis = True
            End If
        ElseIf strtmpval = "hash" Then
            If StrComp(cmndvalue, "md5", vbTextCompare) = 0 Or StrComp(cmndvalue, "sha", vbTextCompare) = 0 Then
                returnvalis = True
            End If
        ElseIf strtmpval = "group" Then
            ' Only groups 1, 2 and 5 are accepted.
            If StrComp(cmndvalue, "1", vbTextCompare) = 0 Or StrComp(cmndvalue, "2", vbTextCompare) = 0 Or StrComp(cmndvalue, "5", vbTextCompare) = 0 Then
                returnvalis = True
            End If
        ElseIf strtmpval = "encryption_method" Then
            If StrComp(cmndvalue, "esp-aes", vbTextCompare) = 0 Or StrComp(cmndvalue, "esp-aes-192", vbTextCompare) = 0 Or StrComp(cmndvalue, "esp-aes-256", vbTextCompare) = 0 Or StrComp(cmndvalue, "esp-des", vbTextCompare) = 0 Or StrComp(cmndvalue, "esp-3des", vbTextCompare) = 0 Or StrComp(cmndvalue, "esp-null", vbTextCompare) = 0 Then
                returnvalis = True
            End If
        ElseIf strtmpval = "authentication_method" Then
            If StrComp(cmndvalue, "esp-md5-hmac", vbTextCompare) = 0 Or StrComp(cmndvalue, "esp-sha-hmac", vbTextCompare) = 0 Or StrComp(cmndvalue, "esp-none", vbTextCompare) = 0 Then
                returnvalis = True
            End If
        End If


        isakmp_policycheck = returnvalis
    End Function

    Private Function checkfor_hsrppriority(ByVal cmndvalue As String) As Boolean
        ' check the value is number and between 1 and 255 
        checkfor_hsrppriority = False
        If (condtocheck_numeric(cmndvalue) = True) Then
            'value is numeric
            If CDbl(cmndvalue) >= 1 And CDbl(cmndvalue) <= 255 Then
                checkfor_hsrppriority = True
            End If
        End If
    End Function

    Private Function checkcondfor_slotnum1byportnum1(ByVal cmndvalue As String) As Boolean
        'check if commmand like fastethernet 0/0 is present in DB based on the provided HW 
        'for like interface ethernet 1/1 there are no sub interfaces 
        Dim oledbcmd As OleDb.OleDbCommand
        Dim strcheckpath As Boolean = False
        Dim cmndvaluearray() As String
        Dim oledbcmdret As OleDb.OleDbDataReader
        Dim tmppos As Integer
        Dim i As Integer = 0
        Dim strtmpvalue As String
        Dim varslot As String = ""
        Dim strtmpvarslot As String = ""
        Dim varint As Integer = 0
        Dim strtmpint As String = ""
        Dim varintname As String = ""


        checkcondfor_slotnum1byportnum1 = False
        'InStr can Select Char Sets and find the Position of a Char in a String "ABCDEFG"
        'Instr(1, "ABCDEFG", "EFG") will return 5

        subint_num = ""
        'the value must have a slash and no dot point 
        tmppos = 0
        ' A slash is required and a dot is refused, so subinterface forms fail here. subint_num is
        ' cleared first so an earlier subinterface number does not carry over.
        tmppos = InStr(cmndvalue, ".", vbBinaryCompare)
        i = InStr(cmndvalue, "/", vbBinaryCompare)
        If Not (i = 0) And tmppos = 0 Then

            cmndvaluearray = Split(cmndvalue, "/")
            ' This rewrites the shared scmds array in place, so later checks on the same command
            ' see "IsdnBri".
            If scmds(1) = "bri" Then
                scmds(1) = "IsdnBri"
            End If
            If scmds(2) = "bri" Then
                scmds(2) = "IsdnBri"
            End If


            'cmndvaluearray(0) = slot or module num 
            'cmndvalue = slot_numslash_portnum
            If scmds(0) = "show" And scmds(1) = "" And cmndvalue1 = "ipv6" Then
                int_port = scmds(3) & cmndvaluearray(0)
                varintname = scmds(3)
            ElseIf scmds(0) = "show" And scmds(1) = "interfaces" Then
                int_port = scmds(2) & cmndvaluearray(0)
                varintname = scmds(2)
            Else
                int_port = scmds(1) & cmndvaluearray(0)
                varintname = scmds(1)
            End If


            oledbcmd = New OleDb.OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", con)
            oledbcmd.Parameters.AddWithValue("?", If(deviceused, ""))
            oledbcmdret = oledbcmd.ExecuteReader
            Do While oledbcmdret.Read = True
                'interface should be present and slot n port have to checked and set for 
                'only fast and gig interface 
                varint = InStr(oledbcmdret.Item(1), "WAN Slot", vbBinaryCompare)
                If varint > 0 Then
                    ' The slash check above guarantees cmndvaluearray(1) exists. WAN rows are
                    ' matched as "WAN Slot <slot>/<name><port>", e.g. "WAN Slot 0/serial1" for
                    ' token "serial" and "0/1".
                    varslot = "WAN Slot " & cmndvaluearray(0)
                    interface_type = varslot & "/" & varintname & cmndvaluearray(1)

                Else
                    tmppos = InStr(oledbcmdret.Item(1), "/", vbBinaryCompare)
                    If tmppos > 0 Then
                        varslot = int_port & "/" & cmndvaluearray(1)
                        interface_type = varslot
                    Else
                        varslot = int_port
                        interface_type = varslot
                    End If

                End If
                If StrComp(oledbcmdret.Item(1), interface_type, vbTextCompare) = 0 Then
                    checkcondfor_slotnum1byportnum1 = True
                    Exit Do
                End If

            Loop
            oledbcmdret.Close()
        End If

    End Function

    Private Function condfor_slotnumslashportnumdotsubintnum(ByVal cmndvalue As String) As Boolean
        Dim dot_port() As String = New String(0) {}
        Dim oledbcmd As OleDb.OleDbCommand
        Dim dot_pointcheck As Integer
        Dim found_interfaces As Boolean = False
        Dim oledbcmdret As OleDb.OleDbDataReader
        Dim slot_port() As String
        Dim cmndvaluearray() As String
        Dim slot_numberslash_port_numberdot As Integer = 0
        Dim varslot As String

        condfor_slotnumslashportnumdotsubintnum = False
        dot_pointcheck = InStr(cmndvalue, ".", vbBinaryCompare)
        If Not (dot_pointcheck = 0) Then
            dot_port = Split(cmndvalue, ".")
            slot_numberslash_port_numberdot = InStr(dot_port(0), "/", vbBinaryCompare)
        End If

        ' Without a dot, or without a slash before the dot, this stays 0 and the function returns
        ' False without querying.
        If Not (slot_numberslash_port_numberdot = 0) Then


            'strtmpstrarr(1) will give the slot number or module number like fastethernet 0 /0 
            slot_port = Split(dot_port(0), "/")

            Dim interface_type_slot As String
            ' The token (the third word of a show command) and the slot, e.g. "fastethernet" and
            ' "0/3.7" give "fastethernet0"; the port is added below.
            interface_type_slot = If(scmds(0) = "show", scmds(2), scmds(1)) & slot_port(0)

            If scmds(0) = "show" Then
                int_port = scmds(2) & slot_port(1)
            Else
                int_port = scmds(1) & slot_port(1)
            End If

            interface_type = interface_type_slot & "/" & slot_port(1)
            oledbcmd = New OleDb.OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", con)
            oledbcmd.Parameters.AddWithValue("?", If(deviceused, ""))
            oledbcmdret = oledbcmd.ExecuteReader


            'interface_type = value of int_name
            Do While oledbcmdret.Read = True
                'interface should be present and slot n port have to checked and set for 
                'only fast and gig interface 
                varslot = oledbcmdret.Item(1)
                ' The text after the first dot must pass condtocheck_numeric before CDbl runs on
                ' it. The accepted range is 1 to 429497293 inclusive.
                If StrComp(varslot, interface_type, vbTextCompare) = 0 AndAlso condtocheck_numeric(dot_port(1)) AndAlso CDbl(dot_port(1)) >= 1 AndAlso CDbl(dot_port(1)) <= 429497293 Then
                    '>= .1 and .4294
                    'found_interfaces should be set to true when both fast / gig ethernet interface  name and the value after dot point should be valid
                    'and should be greater than 1 
                    found_interfaces = True
                    int_num = slot_port(1)
                    subint_num = dot_port(1)
                    ' interface_type is replaced by the row's name, so callers get
                    ' "FastEthernet0/0" rather than the typed "fastethernet0/0".
                    interface_type = oledbcmdret.Item(1)

                    Exit Do

                End If

            Loop
            oledbcmdret.Close()
        End If
        condfor_slotnumslashportnumdotsubintnum = found_interfaces


    End Function


    Private Function condfor_dot1q(ByVal cmndvalue As String) As Boolean
        condfor_dot1q = False
        If StrComp(cmndvalue, "dot1q", vbTextCompare) = 0 Or StrComp(cmndvalue, "802.1Q", vbTextCompare) = 0 Then
            ' routvalues must already be sized past rval, since nothing here grows it. Each
            ' accepted value is stored and rval moves on by one.
            routvalues(rval) = cmndvalue
            rval = rval + 1
            condfor_dot1q = True
        End If
    End Function
    Private Function condfor_loopback(ByVal cmndvalue As String) As Boolean

        ' check the value is number and between 0 and 9
        condfor_loopback = False
        If (condtocheck_numeric(cmndvalue) = True) Then
            'value is numeric
            If CDbl(cmndvalue) >= 0 And CDbl(cmndvalue) <= 9 Then
                condfor_loopback = True
                interface_type = "loopback"
                loopback_int_num = CInt(cmndvalue)
            End If
        End If

    End Function

    Private Function checkfor_dialergroupnum(ByVal cmndvalue As String) As Boolean
        ' check if value between 0 and 100 
        checkfor_dialergroupnum = False
        If condtocheck_numeric(cmndvalue) = True Then
            'value is numeric
            If CDbl(cmndvalue) > 0 And CDbl(cmndvalue) < 100 Then
                checkfor_dialergroupnum = True
                routvalues(rval) = cmndvalue
                rval = rval + 1
            End If
        End If
    End Function

    Private Function checkfor_permitdeny(ByVal cmndvalue As String) As Boolean
        ' check for permit deny in a context 
        checkfor_permitdeny = False
        If (StrComp(cmndvalue, "permit") = 0 Or StrComp(cmndvalue, "deny") = 0) Then
            checkfor_permitdeny = True
            routvalues(rval) = cmndvalue
            rval = rval + 1
        End If
    End Function
    Private Function checkfor_dialerlist(ByVal cmndvalue As String) As Boolean

        ' check the value is number and between 0 and 100
        checkfor_dialerlist = False
        If (condtocheck_numeric(cmndvalue) = True) Then
            'value is numeric
            If CDbl(cmndvalue) > 0 And CDbl(cmndvalue) < 100 Then
                checkfor_dialerlist = True
                routvalues(rval) = cmndvalue
                rval = rval + 1
            End If
        End If

    End Function
    Private Function checkphonenumindialermap(ByVal cmndvalue As String) As Boolean
        'condition check for number in dialer map
        ' cmndvalue have to be numeric and char value should be bw 30 and 39 
        ' char value = 48 -57
        Dim retval, varstrlen, i As Integer, temp As String
        Dim strtmp As String
        Dim resultvalue As Boolean

        checkphonenumindialermap = False

        varstrlen = Len(cmndvalue)
        temp = cmndvalue

        ' Each character must be a digit, ASCII 48 to 57. An empty string skips the loop, leaves
        ' resultvalue False and is rejected.
        For i = 1 To Len(cmndvalue)
            strtmp = Left(temp, 1)
            retval = Asc(strtmp)
            If retval >= 48 And retval <= 57 Then
                resultvalue = True
            Else
                resultvalue = False
                Exit For
            End If
            temp = Right(temp, Len(temp) - 1)
        Next

        ' Up to 10 digits are accepted.
        If varstrlen <= 10 And resultvalue Then
            ' check if length is more than 10 then invalid
            checkphonenumindialermap = True
            routvalues(rval) = cmndvalue
            rval = rval + 1
        End If

    End Function
    Private Function condto_switchtype(ByVal cmndvalue As String) As Boolean
        '   basic-5ess | basic-dms100 | basic-ni1 | basic-ni2 | pri-net5 
        condto_switchtype = False
        ' These names are compared under Option Compare, so case matters unless text comparison is
        ' set.
        If StrComp(cmndvalue, "basic-5ess") = 0 Or StrComp(cmndvalue, "basic-dms100") = 0 Or StrComp(cmndvalue, "basic-ni1") = 0 Or StrComp(cmndvalue, "basic-ni2") = 0 Or StrComp(cmndvalue, "pri-net5") = 0 Then
            routvalues(rval) = cmndvalue
            rval = rval + 1
            condto_switchtype = True
        End If
    End Function

    Private Function slotnumslashportnumdotsubintnum(ByVal cmndvalue As String) As Boolean
        Dim dot_port() As String
        Dim oledbcmd As OleDb.OleDbCommand
        Dim dot_pointcheck As Integer
        Dim found_interfaces As Boolean = False
        Dim oledbcmdret As OleDb.OleDbDataReader
        Dim slot_port() As String
        Dim cmndvaluearray() As String
        Dim slot_numberslash_port_numberdot As Integer = 0
        Dim varslot As String
        ReDim dot_port(0)
        slotnumslashportnumdotsubintnum = False
        dot_pointcheck = InStr(cmndvalue, ".", vbBinaryCompare)
        If Not (dot_pointcheck = 0) Then
            dot_port = Split(cmndvalue, ".")
            slot_numberslash_port_numberdot = InStr(dot_port(0), "/", vbBinaryCompare)
        End If

        If Not (slot_numberslash_port_numberdot = 0) Then

            'strtmpstrarr(1) will give the slot number or module number like fastethernet 0 /0 
            slot_port = Split(dot_port(0), "/")

            ' The name is built as "WAN Slot <slot>/<token><port>". For token "serial" and "0/1.5"
            ' that is "WAN Slot 0/serial1", with 5 stored in subint_num on a match.
            varslot = "WAN Slot " & slot_port(0)
            If scmds(0) = "show" Then
                int_port = scmds(2) & slot_port(1)
            Else
                int_port = scmds(1) & slot_port(1)
            End If


            interface_type = varslot & "/" & int_port
            ' The database is read only when the part after the dot passes condtocheck_numeric;
            ' otherwise the result stays False.
            If condtocheck_numeric(dot_port(1)) Then
                oledbcmd = New OleDb.OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", con)
                oledbcmd.Parameters.AddWithValue("?", If(deviceused, ""))
                oledbcmdret = oledbcmd.ExecuteReader

                'interface_type = value of int_name
                Do While oledbcmdret.Read = True
                    'interface should be present and slot n port have to checked and set for 
                    'only fast and gig interface 
                    If StrComp(oledbcmdret.Item(1), interface_type, vbTextCompare) = 0 And CDbl(dot_port(1)) >= 1 And CDbl(dot_port(1)) <= 429497293 Then
                        found_interfaces = True
                        int_num = slot_port(1)
                        subint_num = dot_port(1)
                        Exit Do

                    End If

                Loop
                oledbcmdret.Close()
            End If
        End If
        slotnumslashportnumdotsubintnum = found_interfaces
    End Function

End Module
