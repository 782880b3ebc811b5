' Validation helpers for command arguments: VLAN ranges, banner and line text, letter-only and
' alphanumeric names, domain names, and IPv6 addresses with prefix lengths. Several checks append
' the accepted text to the shared routvalues array at index rval and then advance rval, so later
' code reads values in the order the checks ran. The banner and line checks read the whole command
' line from query_rec, not their argument. The IPv6 routines count "::" occurrences, then take
' either a compressed path (exactly one "::") or a full path (exactly eight groups), and both
' paths reuse checkforipv6_hexenry for the per-group hex test. validateipv6address1 also expands
' the address to eight zero-padded groups through insertzeros, storing it in strentaddr and the
' prefix in prflen.
Partial Module modcon

    ''' <summary>
    ''' Accepts "low-high" only when both sides are integers, low is in 2..4094 and high is above
    ''' low and at most 4094; for example "10-20" passes, while "1-5", "100-50" and "7" fail.
    ''' </summary>
    Private Function condfor_vlanrangechecking(cmdvalue As String) As Boolean
        Dim var() As String, first_val As Integer, second_val As Integer
        ' A value with no "-" gives one element (UBound 0) and falls to the final Else, returning
        ' False.
        var = Split(cmdvalue, "-")
        If UBound(var) > 0 Then
            ' If either side is empty, as in "10-", no branch assigns the result, so the function
            ' returns its default False.
            If (var(0) <> "" And var(1) <> "") Then
                If Not Integer.TryParse(var(0), first_val) OrElse Not Integer.TryParse(var(1), second_val) Then
                    Return False
                End If
                If (first_val >= 2 And first_val <= 4094) Then
                    If (first_val < second_val) Then
                        If (second_val > first_val And second_val <= 4094) Then
                            condfor_vlanrangechecking = True
                        Else
                            condfor_vlanrangechecking = False
                        End If
                    Else
                        condfor_vlanrangechecking = False
                    End If
                Else
                    condfor_vlanrangechecking = False
                End If
            End If
        Else
            condfor_vlanrangechecking = False
        End If
    End Function

    ''' <summary>
    ''' Extracts a delimited banner message from the full command line and stores the trimmed text
    ''' when it is at most 255 characters.
    ''' </summary>
    Private Function condfor_bannercommand(cmndvalue As String) As Boolean
        Dim index As Integer, msgvalue As String = "", msgval As String = ""
        Dim first_character As String, tpos As Integer

        Dim var() As String, i As Integer

        ' Words 0 and 1 are the command and banner type; the message starts at word 2, so a line
        ' with fewer than three words leaves msgvalue empty and the result False.
        var = Split(query_rec, " ")
        If UBound(var) > 0 Then
            If (UBound(var) > 1) Then
                msgvalue = var(2)
            End If
        End If

        ' The first character of the message is its delimiter, as in "#Welcome all#", where the
        ' delimiter is "#".
        first_character = Left(msgvalue, 1)

        ' Rejoins the remaining words with single spaces so a message containing spaces is
        ' searched as one string.
        For i = 3 To UBound(var)
            msgvalue = msgvalue + " " + var(i)
        Next
        If msgvalue <> "" Then
            ' Drops the opening delimiter and finds the closing one; for "#Welcome all#", msgval
            ' is "Welcome all#" and tpos is 12, so Left keeps the 11 characters "Welcome all".
            msgval = Right(msgvalue, Len(msgvalue) - 1)
            tpos = InStr(msgval, first_character)
        End If
        ' Assigning 0 sets the Boolean result to False, which stays in place when no closing
        ' delimiter is found (tpos 0).
        condfor_bannercommand = 0
        If tpos <> 0 Then
            msgval = Left(msgval, tpos - 1)
            msgval = LTrim(msgval)
            msgval = RTrim(msgval)
            index = Len(msgval)
            If index <= 255 Then
                condfor_bannercommand = True
                routvalues(rval) = msgval
                rval = rval + 1
            End If
        End If
    End Function

    ''' <summary>
    ''' Stores the second word of query_rec when it is at most 255 characters; with only one word
    ''' nothing is assigned and the result is the default False.
    ''' </summary>
    Private Function condfor_LINEcommand(cmndvalue As String) As Boolean
        Dim var() As String
        Dim line_val As String
        var = Split(query_rec, " ")
        If UBound(var) > 0 Then
            line_val = var(1)
            Dim slen As Integer
            slen = Len(line_val)
            condfor_LINEcommand = 0
            If slen <= 255 Then
                condfor_LINEcommand = True
                routvalues(rval) = line_val
                rval = rval + 1
            End If
        End If
    End Function

    ''' <summary>
    ''' Accepts 1 to 40 ASCII letters only, and records the name in routmapname when the current
    ''' command word is "route-map"; nothing is added to routvalues here.
    ''' </summary>
    Private Function condfor_maptagandword1(cmndvalue As String) As Boolean
        Dim ln As Integer
        Dim blnletters As Boolean
        Dim asc1 As Integer, ch As String
        Dim i As Integer
        Dim tmpstr As String
        ln = Len(cmndvalue)
        tmpstr = cmndvalue
        ' Scans one character at a time, stopping at the first non-letter; an empty string never
        ' enters the loop, so blnletters stays False and the name is rejected.
        For i = 1 To Len(cmndvalue)
            ch = Left(tmpstr, 1)
            asc1 = Asc(ch)
            If (asc1 >= 65 And asc1 <= 90) Or (asc1 >= 97 And asc1 <= 122) Then
                blnletters = True
            Else
                blnletters = False
                Exit For
            End If
            tmpstr = Right(tmpstr, Len(tmpstr) - 1)
        Next
        condfor_maptagandword1 = False
        If ln <= 40 And blnletters = True Then
            condfor_maptagandword1 = True
            If scmds(0) = "route-map" Then
                routmapname = cmndvalue
            End If
        End If
    End Function


    'Under Research
    Private Function condfor_domainnamecommand(cmndvalue As String) As Boolean
        Dim ln As Integer
        Dim blnallowedchars As Boolean
        Dim asc1 As Integer, ch As String
        Dim i As Integer
        Dim tmpstr As String
        ln = Len(cmndvalue)
        ' The value is appended before any check runs, so rval advances whether or not the name is
        ' accepted.
        routvalues(rval) = cmndvalue
        rval = rval + 1
        tmpstr = cmndvalue
        For i = 1 To Len(cmndvalue)
            ch = Left(tmpstr, 1)
            asc1 = Asc(ch)
            ' Allowed characters are digits, ASCII letters and the period (code 46); anything else
            ' stops the scan with a False result.
            If (asc1 >= 48 And asc1 <= 57) Or (asc1 >= 65 And asc1 <= 90) Or (asc1 >= 97 And asc1 <= 122) Or (asc1 = 46) Then
                blnallowedchars = True
            Else
                blnallowedchars = False
                Exit For
            End If
            tmpstr = Right(tmpstr, Len(tmpstr) - 1)
        Next
        condfor_domainnamecommand = False
        If ln <= 40 And blnallowedchars = True Then
            condfor_domainnamecommand = True
        End If
    End Function
    'Under Research
    Private Function condfor_poolnameand_peergroupcommand(cmndvalue As String) As Boolean
        Dim ln As Integer
        Dim blnalphanumeric As Boolean
        Dim asc1 As Integer, ch As String
        Dim i As Integer
        Dim tmpstr As String

        ln = Len(cmndvalue)
        tmpstr = cmndvalue
        For i = 1 To Len(cmndvalue)
            ch = Left(tmpstr, 1)
            asc1 = Asc(ch)
            If (asc1 >= 48 And asc1 <= 57) Or (asc1 >= 65 And asc1 <= 90) Or (asc1 >= 97 And asc1 <= 122) Then
                blnalphanumeric = True
            Else
                blnalphanumeric = False
                Exit For
            End If
            tmpstr = Right(tmpstr, Len(tmpstr) - 1)
        Next
        ' Same 40-character alphanumeric rule as validate_alphanumericchar; the value is stored
        ' only after it passes.
        condfor_poolnameand_peergroupcommand = False
        If ln <= 40 And blnalphanumeric = True Then
            condfor_poolnameand_peergroupcommand = True
        End If
        If condfor_poolnameand_peergroupcommand = True Then
            routvalues(rval) = cmndvalue
            rval = rval + 1
        End If
    End Function


    ''' <summary>
    ''' Accepts 1 to 40 ASCII letters and digits in cmdval and appends it to routvalues on success;
    ''' an empty value fails because the scan loop never sets the flag.
    ''' </summary>
    Private Function validate_alphanumericchar(v As String, cmdval As String) As Boolean
        Dim ln As Integer
        Dim blnalphanumeric As Boolean
        Dim asc1 As Integer, ch As String
        Dim i As Integer
        Dim tmpstr As String
        ln = Len(cmdval)
        tmpstr = cmdval
        For i = 1 To Len(cmdval)
            ch = Left(tmpstr, 1)
            asc1 = Asc(ch)
            If (asc1 >= 48 And asc1 <= 57) Or (asc1 >= 65 And asc1 <= 90) Or (asc1 >= 97 And asc1 <= 122) Then
                blnalphanumeric = True
            Else
                blnalphanumeric = False
                Exit For
            End If
            tmpstr = Right(tmpstr, Len(tmpstr) - 1)
        Next
        validate_alphanumericchar = False
        If ln <= 40 And blnalphanumeric = True Then
            validate_alphanumericchar = True
            routvalues(rval) = cmdval
            rval = rval + 1
        End If
    End Function

    ''' <summary>
    ''' Routes a ping target: "address/prefix" goes to validateipv6forpingcmd, and an address
    ''' without "/" may only be a loopback form checked by checkforloopbackaddr.
    ''' </summary>
    Private Function validate_ipv6add_forpingcommand(cmndvalue As String) As Boolean
        Dim var() As String, v3() As String
        Dim blnvalid As Boolean


        var = Split(cmndvalue, "/")
        If UBound(var) > 0 Then
            ' A space after the prefix, as in "2001:db8::1/64 x", means extra input follows the
            ' prefix length, which is rejected here.
            v3 = Split(var(1), " ")
            If UBound(v3) > 0 Then

                blnvalid = False
            Else
                blnvalid = validateipv6forpingcmd(var(0), var(1))
            End If


        ElseIf UBound(var) = 0 Then
            blnvalid = checkforloopbackaddr(cmndvalue)
        End If
        validate_ipv6add_forpingcommand = blnvalid
    End Function

    ''' <summary>
    ''' Returns True only for "::1" or an eight-group form ending in 1 with every other group
    ''' numerically zero; an eight-group address whose first digit is 2-9 or a-e is instead handed
    ''' to the general hex check.
    ''' </summary>
    Private Function checkforloopbackaddr(straddr) As Boolean
        Dim s1 As String, vc As String, pos As Integer
        Dim i As Integer, j As Integer
        Dim p1() As String
        s1 = straddr


        ' Counts "::" occurrences in j by repeatedly cutting the string after each match; pos ends
        ' as the match position inside the last cut string, so it is nonzero exactly when at least
        ' one "::" exists.
        While InStr(1, s1, "::") <> 0
            pos = InStr(1, s1, "::", CompareMethod.Text)
            s1 = Mid(s1, pos + 2)
            j = j + 1
        End While

        If pos > 0 Then
            p1 = Split(straddr, "::")
            ' Exactly one "::" with nothing before it and "1" after it, so "::1" passes and "::2"
            ' or "0::1" fail.
            If (p1(0) = "" And p1(1) = "1" And j = 1) Then
                checkforloopbackaddr = True
            Else
                checkforloopbackaddr = False
            End If
        ElseIf j = 0 Then
            p1 = Split(straddr, ":")


            ' Without "::" an address must split into exactly eight groups.
            If UBound(p1) > 0 And UBound(p1) = 7 Then
                For i = 0 To (UBound(p1) - 1)
                    If (Len(p1(i)) > 0 And Len(p1(i)) <= 4) Then

                        vc = Left(p1(0), 1)

                        ' Each of groups 0 to 6 must be numeric zero and group 7 must be 1, so
                        ' "0:0:0:0:0:0:0:1" passes through all seven iterations.
                        If IsNumeric(p1(i)) AndAlso IsNumeric(p1(7)) AndAlso (p1(i) = 0 And p1(7) = 1) Then

                            checkforloopbackaddr = True

                        ElseIf vc Like "[2-9 a-e A-E]" Then
                            checkforloopbackaddr = checkforipv6_hexenry(straddr)
                            Exit For

                        Else
                            checkforloopbackaddr = False
                            Exit For
                        End If
                    Else
                        checkforloopbackaddr = False
                        Exit For
                    End If
                Next

            Else
                checkforloopbackaddr = False
            End If
        End If


    End Function


    ''' <summary>
    ''' Validates an address and prefix length for ping: the prefix must be numeric and in 64..127,
    ''' and the address must be either one-"::" compressed or exactly eight hex groups.
    ''' </summary>
    Private Function validateipv6forpingcmd(strv, strv1) As Boolean
        Dim s1 As String, v1() As String, pos As Integer
        Dim i As Integer, j As Integer, first_val As String, znum As String
        Dim blnret As Boolean
        Dim len1 As Integer, p1() As String
        Dim strv2 As String

        s1 = strv
        While InStr(1, s1, "::") <> 0
            pos = InStr(1, s1, "::", CompareMethod.Text)
            s1 = Mid(s1, pos + 2)
            j = j + 1
        End While

        If IsNumeric(strv1) Then
            ' Stores the prefix length in the shared prflen before its range is tested, so prflen
            ' holds it even when the range check fails.
            prflen = strv1
            If (prflen >= 64 And prflen < 128) Then
                ' Takes the compressed path only for a single "::" beginning after the fourth
                ' character of an address longer than six characters; for "2001:db8::1", pos is 9,
                ' the length is 11 and j is 1.
                If pos > 4 And Len(strv) > 6 And j = 1 Then
                    p1 = Split(strv, "::")
                    If p1(1) <> "" Then
                        ' Joins the two sides with one ":" so the hex check sees plain groups;
                        ' "2001:db8::1" becomes "2001:db8:1", and a trailing "::" leaves only the
                        ' left side.
                        strv2 = p1(0) + ":" + p1(1)
                    Else
                        strv2 = p1(0)
                    End If

                    v1 = Split(strv2, ":")
                    ' Two to seven groups are allowed, since "::" must stand for at least one zero
                    ' group.
                    If UBound(v1) > 0 And UBound(v1) <= 6 Then
                        blnret = checkforipv6_hexenry(strv2)

                    Else
                        blnret = False
                    End If
                Else
                    v1 = Split(strv, ":")
                    If UBound(v1) > 0 And UBound(v1) = 7 Then
                        len1 = Len(v1(0))
                        first_val = Left(v1(0), 1)
                        ' In the full form, group 0 must have exactly four characters and start
                        ' with 2-9 or a-e; every group then needs 1 to 4 hex digits.
                        blnret = (first_val Like "[2-9 a-e A-E]") And len1 = 4
                        If blnret = True And len1 = 4 Then
                            For Each znum In v1
                                len1 = Len(znum)
                                If (len1 > 0 And len1 <= 4) Then
                                    For i = 1 To len1
                                        first_val = Left(znum, 1)
                                        blnret = first_val Like "[a-f 0-9 A-F]"
                                        If blnret = False Then
                                            Exit For
                                        Else
                                            znum = Right(znum, Len(znum) - 1)
                                        End If
                                    Next
                                Else
                                    blnret = False
                                    Exit For
                                End If
                                If blnret = False Then
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        End If

        If blnret = True Then
            validateipv6forpingcmd = True
        Else
            validateipv6forpingcmd = False
        End If
    End Function

    ''' <summary>
    ''' Splits on ":" and returns True only when there are at least two groups, group 0 starts with
    ''' 2-9 or a-e, and every group has 1 to 4 hex digits; a single group leaves blnhex False.
    ''' </summary>
    Private Function checkforipv6_hexenry(stripv) As Boolean
        Dim j As Integer, first_val As String, rest_val As String
        Dim len1 As Integer, p1() As String
        Dim blnhex As Boolean

        p1 = Split(stripv, ":")
        If UBound(p1) > 0 Then
            first_val = Left(p1(0), 1)
            blnhex = first_val Like "[2-9 a-e A-E]"
            If blnhex = True Then
                For Each rest_val In p1
                    len1 = Len(rest_val)
                    ' An empty group, such as one left by a stray "::", fails the length test and
                    ' ends the scan.
                    If (len1 > 0 And len1 <= 4) Then
                        For j = 1 To len1
                            first_val = Left(rest_val, 1)
                            blnhex = (first_val Like "[0-9 a-f A-F]")
                            If blnhex = False Then
                                Exit For
                            Else
                                rest_val = Right(rest_val, Len(rest_val) - 1)
                            End If
                        Next
                    Else
                        blnhex = False
                        Exit For
                    End If
                    If blnhex = False Then
                        Exit For
                    End If
                Next
            Else
                blnhex = False
            End If
        End If
        If blnhex = True Then
            checkforipv6_hexenry = True
        Else
            checkforipv6_hexenry = False
        End If
    End Function

    ''' <summary>
    ''' Sets stripvaddr from an "address/prefix" value; with no "/", stripvaddr is left unchanged.
    ''' </summary>
    Private Sub validate_ipv6addresses(cmndvalue As String)
        Dim s3() As String
        Dim s4() As String
        s3 = Split(cmndvalue, "/")
        If UBound(s3) > 0 Then
            ' Text after the prefix length sends both parts to validateipv6address, while a bare
            ' prefix goes to validateipv6address1.
            s4 = Split(s3(1), " ")
            If UBound(s4) > 0 Then
                stripvaddr = validateipv6address(s3(0), s3(1))
            Else
                stripvaddr = validateipv6address1(s3(0), s3(1))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Validates like validateipv6forpingcmd but returns the address expanded to eight four-digit
    ''' groups, or "" on any rejection, and writes the same result to strentaddr.
    ''' </summary>
    Private Function validateipv6address1(strv As String, strv1 As String) As String
        Dim s1 As String, v1() As String, pos As Integer
        Dim i As Integer, j As Integer, first_val As String, znum As String
        Dim strent As String
        Dim blnret As Boolean
        Dim len1 As Integer, p1() As String, x As Integer
        Dim strv2 As String
        Dim fulladdr As String = ""
        Dim str1, str2, zerovalstr As String
        str1 = ""
        zerovalstr = ""
        str2 = ""
        s1 = strv
        While InStr(1, s1, "::") <> 0
            pos = InStr(1, s1, "::", CompareMethod.Text)
            s1 = Mid(s1, pos + 2)
            j = j + 1
        End While

        If IsNumeric(strv1) Then
            prflen = strv1
            If (prflen >= 64 And prflen < 128) Then
                ' Compressed form: one "::" starting after the fourth character of an address
                ' longer than six characters.
                If pos > 4 And Len(strv) > 6 And j = 1 Then
                    p1 = Split(strv, "::")
                    If p1(1) <> "" Then
                        strv2 = p1(0) + ":" + p1(1)
                    Else
                        strv2 = p1(0)
                    End If


                    v1 = Split(strv2, ":")
                    If UBound(v1) > 0 And UBound(v1) <= 6 Then
                        blnret = checkforipv6_hexenry(strv2)
                        If blnret = True Then
                            ' Pads each side's groups to four digits; for "2001:db8::1", str1 is
                            ' "2001:0db8" and str2 is "0001".
                            str1 = insertzeros(p1(0))
                            If (p1(1) <> "") Then
                                str2 = insertzeros(p1(1))
                            End If
                            If str2 <> "" Then
                                strent = str1 + ":" + str2

                            Else
                                strent = str1
                            End If

                            ' Each padded group is four characters plus a separating colon, so n
                            ' groups occupy 5n-1 characters; lengths 9, 14, 19, 24, 29 and 34 mean
                            ' 2 to 7 groups, and the zero run supplies the missing 6 down to 1
                            ' groups.
                            If Len(strent) = 9 Then
                                zerovalstr = ":0000:0000:0000:0000:0000:0000:"
                            ElseIf Len(strent) = 14 Then
                                zerovalstr = ":0000:0000:0000:0000:0000:"
                            ElseIf Len(strent) = 19 Then
                                zerovalstr = ":0000:0000:0000:0000:"
                            ElseIf Len(strent) = 24 Then
                                zerovalstr = ":0000:0000:0000:"
                            ElseIf Len(strent) = 34 Then
                                zerovalstr = ":0000:"
                            ElseIf Len(strent) = 29 Then
                                zerovalstr = ":0000:0000:"
                            End If
                            ' "2001:0db8:0001" (length 14) gains five zero groups, giving
                            ' "2001:0db8:0000:0000:0000:0000:0000:0001"; with nothing after "::",
                            ' the zero run's trailing colon is cut instead.
                            If (str2 <> "") Then
                                fulladdr = str1 + zerovalstr + str2
                            Else
                                fulladdr = str1 + zerovalstr
                                fulladdr = Left(fulladdr, Len(fulladdr) - 1)
                            End If
                        Else
                            blnret = False
                            fulladdr = ""
                        End If
                    Else
                        blnret = False
                    End If
                Else
                    v1 = Split(strv, ":")
                    If UBound(v1) > 0 And UBound(v1) = 7 Then
                        len1 = Len(v1(0))
                        first_val = Left(v1(0), 1)
                        blnret = first_val Like "[2-9 a-e A-E]"
                        ' Full form: eight groups with a four-character first group starting with
                        ' 2-9 or a-e; a shorter first group leaves fulladdr empty.
                        If blnret = True And len1 = 4 Then
                            For x = 0 To UBound(v1)
                                znum = v1(x)
                                len1 = Len(znum)
                                If (len1 > 0 And len1 <= 4) Then
                                    For i = 1 To len1
                                        first_val = Left(znum, 1)
                                        blnret = first_val Like "[a-f 0-9 A-F]"
                                        If blnret = False Then
                                            Exit For
                                        Else
                                            znum = Right(znum, Len(znum) - 1)
                                        End If
                                    Next
                                Else
                                    blnret = False
                                    fulladdr = ""
                                    Exit For
                                End If
                                ' Each group that passes the hex test is padded with leading zeros
                                ' to four digits and followed by a colon; a failing group clears
                                ' everything collected so far.
                                If blnret = True Then
                                    znum = v1(x)
                                    If Len(znum) > 0 And Len(znum) = 3 Then
                                        znum = "0" + znum
                                        fulladdr = fulladdr + znum + ":"
                                    ElseIf Len(znum) > 0 And Len(znum) = 2 Then
                                        znum = "00" + znum
                                        fulladdr = fulladdr + znum + ":"
                                    ElseIf Len(znum) > 0 And Len(znum) = 1 Then
                                        znum = "000" + znum
                                        fulladdr = fulladdr + znum + ":"
                                    ElseIf Len(znum) > 0 And Len(znum) = 4 Then
                                        fulladdr = fulladdr + znum + ":"
                                    End If
                                Else
                                    fulladdr = ""
                                    Exit For
                                End If
                            Next
                            ' Removes the colon added after the eighth group.
                            If fulladdr <> "" Then
                                fulladdr = Left(fulladdr, Len(fulladdr) - 1)
                            End If
                        End If
                    Else
                        blnret = False
                        fulladdr = ""

                    End If
                End If
            End If
        End If

        ' strentaddr receives the same value as the return, including "" when the address is
        ' rejected.
        strentaddr = fulladdr
        validateipv6address1 = fulladdr
    End Function

    ''' <summary>
    ''' Pads every colon-separated group to four characters with leading zeros and rejoins them, so
    ''' "db8:1" becomes "0db8:0001"; the only caller in this module passes groups already checked to
    ''' hold 1 to 4 hex digits.
    ''' </summary>
    Private Function insertzeros(str1 As String) As String
        Dim v1() As String, i As Integer, strv As String, vstr2 As String
        vstr2 = ""
        v1 = Split(str1, ":")
        If UBound(v1) > 0 Then
            For i = 0 To UBound(v1)
                strv = v1(i)
                If Len(strv) > 0 And Len(strv) = 3 Then
                    strv = "0" + strv
                    vstr2 = vstr2 + strv + ":"
                ElseIf Len(strv) > 0 And Len(strv) = 2 Then
                    strv = "00" + strv
                    vstr2 = vstr2 + strv + ":"
                ElseIf Len(strv) > 0 And Len(strv) = 1 Then
                    strv = "000" + strv
                    vstr2 = vstr2 + strv + ":"
                ElseIf Len(strv) > 0 And Len(strv) = 4 Then
                    vstr2 = vstr2 + strv + ":"
                End If
            Next
        Else
            ' Input without a colon is a single group, padded the same way.
            strv = str1
            If Len(strv) > 0 And Len(strv) = 3 Then
                strv = "0" + strv
                vstr2 = strv + ":"
            ElseIf Len(strv) > 0 And Len(strv) = 2 Then
                strv = "00" + strv
                vstr2 = strv + ":"
            ElseIf Len(strv) > 0 And Len(strv) = 1 Then
                strv = "000" + strv
                vstr2 = strv + ":"
            ElseIf Len(strv) > 0 And Len(strv) = 4 Then
                vstr2 = strv + ":"
            End If

        End If
        ' Strips the colon appended after the last group.
        vstr2 = Left(vstr2, Len(vstr2) - 1)
        insertzeros = vstr2
    End Function


End Module
