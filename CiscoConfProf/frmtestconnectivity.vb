''' <summary>
''' Validates a destination typed by the user and sends ping or traceroute commands (plain, IPv6 or
''' MPLS) through the shared multicmdlevelcheck2 routine, then shows the result. The ping and
''' traceroute handlers sort the input by its characters: text containing "." goes to CheckValidate,
''' text containing ":" goes to the IPv6 checks in this form, and anything else goes to the hostname
''' check. Each handler writes the shared prompt and query_rec before calling multicmdlevelcheck2,
''' then copies the shared response into txtpingresponse and passes query_rec to
''' checkfor_useranswers, so that order must hold. Closing the form by the user clears the shared
''' blnisfrunning flag.
''' </summary>
Public Class frmtestconnectivity
    Private Sub butping_Click(sender As Object, e As EventArgs) Handles butping.Click
        Dim intreturn, intreturn1 As Integer
        Dim blnvalid As Boolean
        txtpingresponse.Text = ""
        If txtdestination.Text = "" Then
            MsgBox("Enter destination IP address or hostname", , "CYDEVEX")
            txtdestination.Focus()
            Exit Sub
        End If
        ' The "." test comes first, so input holding both "." and ":" is validated by
        ' CheckValidate and never reaches the IPv6 checks.
        intreturn = InStr(txtdestination.Text, ".")
        intreturn1 = InStr(txtdestination.Text, ":")
        If intreturn > 0 Then
            blnvalid = CheckValidate(txtdestination.Text)
            If blnvalid = False Then
                MsgBox("Enter the valid ip address or Destination host name", , "CYDEVEX")
                txtdestination.Text = ""
                txtdestination.Focus()
                Exit Sub
            End If
        ElseIf intreturn1 > 0 Then
            blnvalid = validate_ipv6add_forpingcommand(txtdestination.Text)
            If blnvalid = False Then
                MsgBox("Enter the valid ipv6 address", , "CYDEVEX")
                txtdestination.Text = ""
                txtdestination.Focus()
                Exit Sub
            End If
        Else
            blnvalid = validate_hostname(txtdestination.Text)
            If blnvalid = False Then
                MsgBox("Enter the valid hostname", , "CYDEVEX")
                txtdestination.Text = ""
                txtdestination.Focus()
                Exit Sub
            End If
        End If
        ' The prompt depends on dev_used_ind: ":" when it is 3 and "#" otherwise. It must be set
        ' before multicmdlevelcheck2 runs.
        If dev_used_ind = 3 Then
            prompt = ":"
        Else
            prompt = "#"
        End If
        ' intreturn1 is reused here so that only input that took the IPv6 branch gets the "ping
        ' ipv6" form; IPv4 addresses and hostnames get plain "ping".
        If intreturn1 > 0 Then
            query_rec = "ping ipv6 " & txtdestination.Text
            multicmdlevelcheck2()
        Else
            query_rec = "ping " & txtdestination.Text
            multicmdlevelcheck2()
        End If
        ' response is read only after multicmdlevelcheck2 has returned, so the box shows the
        ' output of this command.
        txtpingresponse.Text = response
        checkfor_useranswers(query_rec)
        Exit Sub
    End Sub
    
    ''' <summary>
    ''' Splits on "/" to separate an address from a prefix length. For example, "2001:db8::1/64"
    ''' gives "2001:db8::1" and "64". Only the first "/" piece is checked as the prefix. A prefix
    ''' containing a space is rejected. Input with no "/" must pass checkforloopbackaddr instead.
    ''' </summary>
    Private Function validate_ipv6add_forpingcommand(ByVal cmndvalue As String) As Boolean
        Dim retbool As Boolean
        Dim strarray As String()
        Dim strarray1 As String()
        strarray = Split(cmndvalue, "/")
        If UBound(strarray) > 0 Then
            strarray1 = Split(strarray(1), " ")
            If UBound(strarray1) > 0 Then
                retbool = False
            Else
                retbool = validateipv6forpingcmd(strarray(0), strarray(1))
            End If

        ElseIf UBound(strarray) = 0 Then
            retbool = checkforloopbackaddr(cmndvalue)
        End If
        Return retbool
    End Function
    ''' <summary>
    ''' Accepts an address without a prefix in two forms: exactly "::1", or eight colon-separated
    ''' groups. In the second case, the address is accepted directly when every group checked is
    ''' zero and the last is 1, or it is handed to checkforipv6_hexenry when the first group starts
    ''' with 2–9 or a–e.
    ''' </summary>
    Private Function checkforloopbackaddr(ByVal straddr) As Boolean
        Dim retbool As Boolean
        Dim intposition As Integer
        Dim intrepcount As Integer
        Dim strarrayv6 As String()
        Dim str1 As String
        Dim incr As Integer
        Dim stripv6 As String
        Dim strleadb4colon As String
        stripv6 = straddr
        ' Counts the "::" occurrences by cutting the text after each match. intposition ends
        ' non-zero if any "::" was found.
        Do While InStr(1, stripv6, "::") <> 0
            intposition = InStr(1, stripv6, "::", CompareMethod.Text)
            stripv6 = Mid(stripv6, intposition + 2)
            intrepcount = intrepcount + 1
        Loop
        If intposition > 0 Then
            strarrayv6 = Split(CStr(straddr), "::")
            ' Only "::1" passes here. "::" must appear once, with nothing before it and exactly
            ' "1" after it.
            If strarrayv6(0) = "" And strarrayv6(1) = "1" And intrepcount = 1 Then
                retbool = True
            Else
                retbool = False
            End If
        ElseIf intrepcount = 0 Then
            strarrayv6 = Split(CStr(straddr), ":")
            ' Without "::", exactly eight groups are needed (UBound 7). For example,
            ' "0:0:0:0:0:0:0:1" splits into eight groups.
            If UBound(strarrayv6) > 0 And UBound(strarrayv6) = 7 Then
                ' The loop stops at index 6, so the length test skips the eighth group. That group
                ' is only checked through its numeric comparison with 1.
                For incr = 0 To UBound(strarrayv6) - 1
                    If Len(strarrayv6(incr)) > 0 And Len(strarrayv6(incr)) <= 4 Then
                        strleadb4colon = Strings.Left(strarrayv6(0), 1)
                        ' "0:0:0:0:0:0:0:1" keeps retbool True at every step. For
                        ' "2001:db8:0:0:0:0:0:1", the first group "2001" is not 0, so the else
                        ' branch runs, and since it starts with "2" the whole string goes to the
                        ' hex check.
                        If IsNumeric(strarrayv6(incr)) AndAlso IsNumeric(strarrayv6(7)) AndAlso strarrayv6(incr) = 0 And strarrayv6(7) = 1 Then
                            retbool = True
                        Else
                            If strleadb4colon Like "[2-9a-eA-E]" Then
                                retbool = checkforipv6_hexenry(straddr)
                                Exit For
                            Else
                                retbool = False
                                Exit For
                            End If
                        End If
                    Else
                        retbool = False
                        Exit For
                    End If
                Next
            Else
                retbool = False
            End If
        End If
        Return retbool
    End Function
    ''' <summary>
    ''' Returns True only if the text has at least one colon, its first character is 2–9 or a–e
    ''' (either case), and every colon-separated group is 1 to 4 hex digits. Any empty group, such
    ''' as one made by "::", fails. Text without a colon returns False because retval is never set.
    ''' </summary>
    Private Function checkforipv6_hexenry(ByVal stripv) As Boolean
        Dim strarrayv6 As String()
        Dim intlen As Integer
        Dim incr As Integer, incr2 As Integer
        Dim retval As Boolean
        Dim str1 As String
        strarrayv6 = Split(CStr(stripv), ":")
        If UBound(strarrayv6) > 0 Then
            str1 = Strings.Left(strarrayv6(0), 1)
            retval = str1 Like "[2-9a-eA-E]"
            If retval = True Then
                For incr = 0 To UBound(strarrayv6)
                    Dim Strv1 As String = strarrayv6(incr)
                    intlen = Len(Strv1)
                    If intlen > 0 And intlen <= 4 Then
                        ' Checks one character per pass by removing the leading character each
                        ' time, so every character of the group is tested.
                        For incr2 = 1 To intlen
                            str1 = Strings.Left(Strv1, 1)
                            retval = str1 Like "[0-9a-fA-F]"
                            If retval = True Then
                                Strv1 = Strings.Right(Strv1, (Len(Strv1) - 1))
                            Else
                                retval = False
                                Exit For
                            End If
                        Next
                    Else
                        retval = False
                        Exit For
                    End If
                    If retval = False Then
                        Exit For
                    End If
                Next
            Else
                retval = False
            End If
        End If
        If retval = True Then
            checkforipv6_hexenry = True
        Else
            checkforipv6_hexenry = False
        End If
    End Function
    ''' <summary>
    ''' Checks an address that has a prefix. The prefix must be numeric and between 64 and 127.
    ''' After that, the address is validated either in its "::" shortened form or as eight full
    ''' groups.
    ''' </summary>
    Private Function validateipv6forpingcmd(ByVal strv As String, ByVal strv1 As String) As Boolean
        Dim strarray As String()
        Dim intno As Integer
        Dim strip As String
        Dim intlen As Integer, intlen2 As Integer
        Dim incr As Integer, incr2 As Integer
        Dim retval As Boolean
        Dim str1 As String
        Dim strv11 As String
        Dim intresult As Integer
        Dim intposition As Integer
        Dim intcon As Integer
        Dim intsqbracket As Integer
        Dim incr1 As Integer
        Dim strarray1 As String()
        Dim strip1 As String
        strip = strv
        ' Counts the "::" occurrences as in checkforloopbackaddr. When there is exactly one,
        ' intposition is its 1-based position in the original string.
        Do While InStr(1, strip, "::") <> 0
            intposition = InStr(1, strip, "::", CompareMethod.Text)
            strip = Mid(strip, intposition + 2)
            intcon = intcon + 1
        Loop

        If IsNumeric(strv1) Then
            intresult = CInt(strv1)
            If intresult >= 64 And intresult < 128 Then
                ' The shortened form needs one "::", starting after position 4, in a string longer
                ' than 6 characters. For example, "2001:db8::1" has "::" at position 9 and length
                ' 11, so it takes this branch.
                If intposition > 4 And Len(strv) > 6 And intcon = 1 Then
                    strarray1 = Split(strv, "::")
                    If strarray1(1) <> "" Then
                        ' The two halves are joined with a single colon so that
                        ' checkforipv6_hexenry sees no empty group. "2001:db8::1" becomes
                        ' "2001:db8:1", which is three groups (UBound 2) and within the 2 to 7
                        ' allowed.
                        strip1 = strarray1(0) & ":" & strarray1(1)
                    Else
                        strip1 = strarray1(0)
                    End If
                    strarray = Split(strip1, ":")
                    If UBound(strarray) > 0 And UBound(strarray) <= 6 Then
                        retval = checkforipv6_hexenry(strip1)
                    Else
                        retval = False
                    End If
                Else

                    ' Addresses that do not meet the "::" conditions, including ones with two or
                    ' more "::", must be eight full groups. An empty group then fails the length
                    ' test.
                    strarray = Split(strv, ":")
                    If UBound(strarray) > 0 And UBound(strarray) = 7 Then
                        intsqbracket = Len(strarray(0))
                        str1 = Strings.Left(strarray(0), 1)
                        ' The first group must be exactly four characters and start with 2–9 or
                        ' a–e. For example, "2001" passes, while "db8" fails on length.
                        retval = (str1 Like "[2-9a-eA-E]") And intsqbracket = 4
                        If retval = True And intsqbracket = 4 Then
                            For incr = 0 To UBound(strarray)
                                strv11 = strarray(incr)
                                intlen = Len(strv11)
                                If intlen > 0 And intlen <= 4 Then
                                    For incr2 = 1 To intlen
                                        str1 = Strings.Left(strv11, 1)
                                        retval = str1 Like "[a-f0-9A-F]"
                                        If retval = True Then
                                            strv11 = Strings.Right(strv11, (Len(strv11) - 1))
                                        Else
                                            retval = False
                                            Exit For
                                        End If
                                    Next
                                    If retval = False Then
                                        Exit For
                                    End If
                                Else
                                    retval = False
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If

        End If

        If retval = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Accepts only ASCII letters and digits (codes 48–57, 65–90, 97–122), up to 40 characters. For
    ''' example, "router1" passes, while "core-sw" fails because "-" is code 45. An empty string
    ''' returns False because blnflag is never set.
    ''' </summary>
    Private Function validate_hostname(ByVal strhostname As String) As Boolean
        Dim strfirstchar As String
        Dim intencode As Integer
        Dim incr1 As Integer
        Dim blnflag As Boolean
        Dim blnavailable As Boolean = False
        Dim strhostnamesav As String
        Dim intlength As Integer
        intlength = Len(strhostname)
        strhostnamesav = strhostname
        For incr1 = 1 To Len(strhostname)
            strfirstchar = Strings.Left(strhostnamesav, 1)
            intencode = Asc(strfirstchar)
            If (intencode >= 48 And intencode <= 57) Or (intencode >= 65 And intencode <= 90) Or (intencode >= 97 And intencode <= 122) Then
                blnflag = True
            Else
                blnflag = False
                Exit For
            End If
            ' Removes the character just checked so that Left always tests the next one.
            strhostnamesav = Strings.Right(strhostnamesav, (Len(strhostnamesav) - 1))
        Next
        If intlength <= 40 And blnflag = True Then
            blnavailable = True
        End If
        Return blnavailable
    End Function

    ''' <summary>
    ''' Follows the same routing as the ping handler, but it clears response first and sets the
    ''' prompt before the empty-input check. The command is built inside each branch as "traceroute"
    ''' or "traceroute ipv6".
    ''' </summary>
    Private Sub buttraceroute_Click(sender As Object, e As EventArgs) Handles buttraceroute.Click
        Dim intreturn As Integer, intreturn1 As Integer
        Dim blnvalid As Boolean
        txtpingresponse.Text = ""
        response = ""
        intreturn = InStr(txtdestination.Text, ".")
        intreturn1 = InStr(txtdestination.Text, ":")
        If dev_used_ind = 3 Then
            prompt = ":"
        Else
            prompt = "#"
        End If
        If txtdestination.Text = "" Then
            MsgBox("Enter destination IP address or hostname", , "CYDEVEX")
            txtdestination.Focus()
            Exit Sub
        End If
        If intreturn > 0 Then
            blnvalid = CheckValidate(txtdestination.Text)
            If blnvalid = False Then
                MsgBox("Enter the valid ip address or Destination host name", , "CYDEVEX")
                txtdestination.Text = ""
                txtdestination.Focus()
                Exit Sub
            End If
            query_rec = "traceroute " & txtdestination.Text
            multicmdlevelcheck2()
        ElseIf intreturn1 > 0 Then
            blnvalid = validate_ipv6add_forpingcommand(txtdestination.Text)
            If blnvalid = False Then
                MsgBox("Enter the valid ipv6 address", , "CYDEVEX")
                txtdestination.Text = ""
                txtdestination.Focus()
                Exit Sub
            Else
                query_rec = "traceroute ipv6 " & txtdestination.Text
                multicmdlevelcheck2()
            End If
        Else
            blnvalid = validate_hostname(txtdestination.Text)
            If blnvalid = False Then
                MsgBox("Enter the valid hostname", , "CYDEVEX")
                txtdestination.Text = ""
                txtdestination.Focus()
                Exit Sub
            Else
                query_rec = "traceroute " & txtdestination.Text
                multicmdlevelcheck2()
            End If
        End If
        ' Runs on every path that reaches a command, showing the traceroute output and passing the
        ' same query_rec on.
        txtpingresponse.Text = response
        checkfor_useranswers(query_rec)
        Exit Sub
    End Sub

    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sends "ping mpls ipv4" with the destination text, without the format checks used by the
    ''' other buttons. It always uses the "#" prompt, whatever dev_used_ind holds.
    ''' </summary>
    Private Sub butpingmpls_Click(sender As Object, e As EventArgs) Handles butpingmpls.Click
        If txtdestination.Text = "" Then
            MsgBox("Enter destination IP address or hostname", , "CYDEVEX")
            txtdestination.Focus()
            Exit Sub
        End If
        prompt = "#"
        query_rec = "ping mpls ipv4 " & txtdestination.Text
        multicmdlevelcheck2()
        txtpingresponse.Text = response
        checkfor_useranswers(query_rec)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same as the MPLS ping handler, but builds "traceroute mpls ipv4". Only empty input is
    ''' rejected.
    ''' </summary>
    Private Sub buttraceroutempls_Click(sender As Object, e As EventArgs) Handles buttraceroutempls.Click
        If txtdestination.Text = "" Then
            MsgBox("Enter destination IP address or hostname", , "CYDEVEX")
            txtdestination.Focus()
            Exit Sub
        End If
        prompt = "#"
        query_rec = "traceroute mpls ipv4 " & txtdestination.Text
        multicmdlevelcheck2()
        txtpingresponse.Text = response
        checkfor_useranswers(query_rec)
        Exit Sub
    End Sub

    Private Sub frmtestconnectivity_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user-initiated close clears blnisfrunning. Other close reasons leave the flag as
        ' it was.
        Select Case e.CloseReason

            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub
End Class
