' Decides whether traffic may pass a device interface by looking up the standard (1 to 99) or
' extended (100 to 199) access list bound to the interface IP for the inbound or outbound
' direction, then walking that list's rules in table order until one matches. Address matching
' turns dotted addresses and wildcard masks into 32-element bit arrays and compares only the bits
' the mask leaves at zero. A second pair of functions scans the joined device and interface tables
' for candidate interfaces on src_dev: the counting function sizes the array that the collecting
' function fills, so both must run with the same protocol and shared state. All queries use the
' shared connection con and module-level state such as source_ip, src_dev, ip_prev, ip_current and
' all_paths.
Imports System.Data.OleDb
Partial Module modcon
    'Module for Bound_Check
    Private Function in_out_bound_check(ByVal ip_add As String, ByVal bound_type As String) As Boolean
        ' Returns True when the packet from source_ip may pass interface ip_add in the given
        ' direction, including when no standard list is bound or the bound list has no rules, and
        ' False when the first matching rule denies or no rule matches. Matching uses the
        ' module-level source_ip; ip_add only selects the interface row.
        Dim com As OleDbCommand
        Dim rs_add As OleDbDataReader
        Dim acc_qry As String = ""
        Dim accesslist As Integer
        Dim nolist As Boolean = True
        ' bound_type must be exactly one of these two strings; otherwise acc_qry stays empty when
        ' the command is built.
        If bound_type = "inbound_check" Then
            acc_qry = "SELECT in_acl_num " & " FROM " & riptbl & " where [" & riptbl & "].[ip] = ? "
        ElseIf bound_type = "outbound_check" Then
            acc_qry = "SELECT out_acl_num " & " FROM " & riptbl & " where [" & riptbl & "].[ip] = ? "
        End If
        ' The interface address is the only parameter, and Nothing is sent as an empty string.
        com = New OleDbCommand(acc_qry, con)
        com.Parameters.AddWithValue("@ip", If(ip_add, ""))
        rs_add = com.ExecuteReader
        If rs_add.HasRows Then
            rs_add.Read()
            ' Only numbers 1 to 99 count as standard lists here; -1 marks an interface with no
            ' list, and 100 to 199 belong to in_out_bound_check1, so for those nolist stays True.
            If rs_add.Item(0) <> -1 And (rs_add.Item(0) >= 1 And rs_add.Item(0) <= 99) Then
                nolist = False
                accesslist = rs_add.Item(0)
            End If
        End If
        rs_add.Close()
        If nolist = False And (accesslist >= 1 And accesslist <= 99) Then
            ' The list number is put straight into the SQL text; at this point it is an Integer
            ' from 1 to 99.
            com = New OleDbCommand("SELECT * FROM access_list where accesslist_num = " & accesslist & " ", con)
            rs_add = com.ExecuteReader
            ' A bound number with no rows in access_list is treated as no list, so traffic passes.
            If Not rs_add.HasRows Then
                nolist = True
                rs_add.Close()
                Return nolist
            End If
            ' The first rule whose address and wildcard mask (columns 1 and 2) cover source_ip
            ' decides, and column 3 False means permit. If no rule matches, nolist stays False,
            ' which denies.
            Do Until rs_add.Read = False
                If ip_wildmask_check(source_ip, rs_add.Item(1), rs_add.Item(2)) = True Then
                    If rs_add.Item(3) = False Then
                        nolist = True  'Permitted
                        Exit Do
                    Else
                        Exit Do  'Denied
                    End If
                End If
            Loop
            rs_add.Close()
        End If
        Return nolist
    End Function

    ''' <summary>
    ''' Extended-list version: returns True when the first Ext_Aclist rule matching both source_ip
    ''' and destination ipadd1 permits and its protocol fits the command in scmds(0), and also when
    ''' the interface has no list in 100 to 199 or that list is empty; otherwise False.
    ''' </summary>
    Private Function in_out_bound_check1(ByVal ipadd As String, ByVal ipadd1 As String, ByVal boundtype As String) As Boolean
        Dim com As OleDbCommand
        Dim rs_add As OleDbDataReader
        Dim rs_add1 As OleDbDataReader
        Dim acc_qry As String = ""
        Dim accesslist As Integer
        Dim nolist As Boolean = True
        Dim proto_match As Boolean
        If boundtype = "inbound_check" Then
            acc_qry = "SELECT in_acl_num " & " FROM " & riptbl & " where [" & riptbl & "].[ip] = ? "
        ElseIf boundtype = "outbound_check" Then
            acc_qry = "SELECT out_acl_num " & " FROM " & riptbl & " where [" & riptbl & "].[ip] = ? "
        End If
        com = New OleDbCommand(acc_qry, con)
        com.Parameters.AddWithValue("@ip", If(ipadd, ""))
        rs_add = com.ExecuteReader
        If rs_add.HasRows Then
            rs_add.Read()
            ' Same lookup as the standard check, but only numbers 100 to 199 are accepted.
            If rs_add.Item(0) <> -1 And (rs_add.Item(0) >= 100 And rs_add.Item(0) <= 199) Then
                nolist = False
                accesslist = rs_add.Item(0)
            End If
        End If
        rs_add.Close()
        If nolist = False And (accesslist >= 100 And accesslist <= 199) Then
            ' Rows of Ext_Aclist with this acl_num are the rules of the extended list.
            com = New OleDbCommand("SELECT * FROM Ext_Aclist where acl_num = " & accesslist & " ", con)
            rs_add = com.ExecuteReader
            If Not rs_add.HasRows Then
                rs_add.Read()
                nolist = True
                rs_add.Close()
                Return nolist
            End If
            Do Until rs_add.Read = False
                ' Columns 4 and 5 hold the source address and wildcard mask, 8 and 9 the
                ' destination address and mask; they are passed in the helper's order: addresses,
                ' then wildcards, then masks.
                If ip_wildmask_check1(source_ip, ipadd1, rs_add.Item(4), rs_add.Item(8), rs_add.Item(5), rs_add.Item(9)) = True Then
                    Dim trnsprot As String
                    trnsprot = rs_add.Item(3)
                    ' Protocol_match links a transport protocol name to the commands it carries;
                    ' the rule's protocol matches when any of its rows has column 2 equal to
                    ' scmds(0).
                    com = New OleDbCommand("select * from Protocol_match where trans_prot=?", con)
                    com.Parameters.AddWithValue("@trans_prot", trnsprot)
                    rs_add1 = com.ExecuteReader
                    ' An "ip" rule with no Protocol_match rows matches every command. Because the
                    ' loop exits at the first address match, proto_match is only ever set for one
                    ' rule per call.
                    If rs_add1.HasRows = False And (trnsprot = "ip") Then   'if protocol field in ext.access list is "ip"
                        proto_match = True
                    Else
                        Do Until rs_add1.Read = False
                            If (scmds(0) = rs_add1.Item(2)) Then
                                proto_match = True
                                Exit Do
                            Else
                                Continue Do
                            End If
                        Loop
                    End If
                    rs_add1.Close()
                    ' Column 1 is the permit flag and column 2 the deny flag. A permit rule whose
                    ' protocol does not match falls through to the deny test and then to the plain
                    ' exit, so the search ends with False instead of going on to the next rule.
                    If rs_add.Item(1) = True And proto_match = True Then    'permitted
                        nolist = True
                        Exit Do
                    ElseIf rs_add.Item(2) = True Then
                        nolist = False
                        Exit Do
                    Else
                        Exit Do
                    End If
                End If
            Loop
            rs_add.Close()
        End If
        Return nolist

    End Function
    'Module for wildmask_check
    'Function to convert decimal to binary and to find whether source address lies between
    '*************************************************************************************
    Private Function ip_wildmask_check(ByVal src_ip As String, ByVal ip_wild As String, ByVal wild_mask As String) As Boolean
        Dim num As Integer
        Dim quotient As Integer
        Dim bin_src_ip(0 To 31) As Byte
        Dim bin_ip_wild(0 To 31) As Byte
        Dim bin_ip_mask(0 To 31) As Byte
        Dim ip_add() As String
        Dim wildmask_add() As String
        Dim mask_add() As String
        '******************************************************************
        ip_add = Split(src_ip, ".")
        wildmask_add = Split(ip_wild, ".")
        mask_add = Split(wild_mask, ".")

        Dim y As Integer
        Dim x As Integer
        ' Octet x is written into positions 8x to 8x+7 with its most significant bit at the lowest
        ' index, filling from the right by repeated division by two. Tracing 5 in octet 3:
        ' position 31 gets 1, 30 gets 0, then quotient 1 goes to 29 and y resets to 23; positions
        ' 24 to 28 keep their zero default. Each address needs four dotted parts with values 0 to
        ' 255 to fit its eight positions.
        y = 31
        For x = 3 To 0 Step -1
            num = ip_add(x)
            Do
                bin_src_ip(y) = num Mod 2
                y = y - 1
                quotient = num \ 2
                ' Stopping when the quotient is 0 or 1 writes that quotient as the last bit, so 0
                ' and 1 still use two positions and 255 fills all eight.
                If quotient = 0 Or quotient = 1 Then
                    bin_src_ip(y) = quotient
                    ' Moves y to the last position of the next lower octet before the For loop
                    ' goes on to x - 1.
                    y = 8 * x - 1
                    Exit Do
                Else
                    num = quotient
                End If
            Loop
        Next
        y = 31
        For x = 3 To 0 Step -1
            num = wildmask_add(x)
            Do
                bin_ip_wild(y) = num Mod 2
                y = y - 1
                quotient = num \ 2
                If quotient = 0 Or quotient = 1 Then
                    bin_ip_wild(y) = quotient
                    y = 8 * x - 1
                    Exit Do
                Else
                    num = quotient
                End If
            Loop
        Next
        y = 31
        For x = 3 To 0 Step -1
            num = mask_add(x)
            Do
                bin_ip_mask(y) = num Mod 2
                y = y - 1
                quotient = num \ 2
                If quotient = 0 Or quotient = 1 Then
                    bin_ip_mask(y) = quotient
                    y = 8 * x - 1
                    Exit Do
                Else
                    num = quotient
                End If
            Loop
        Next
        '***************************************************************
        For x = 0 To 31 Step 1
            If bin_ip_mask(x) = 0 Then  'check for significant bit in the mask
                If Not bin_src_ip(x) = bin_ip_wild(x) Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Two-address version: the source sip must match ip_swild under swildmask and the destination
    ''' dip must match ip_dwild under dwildmask for True; every value is converted with the same
    ''' per-octet binary fill as in ip_wildmask_check.
    ''' </summary>
    Private Function ip_wildmask_check1(ByVal sip As String, ByVal dip As String, ByVal ip_swild As String, ByVal ip_dwild As String, ByVal swildmask As String, ByVal dwildmask As String) As Boolean
        Dim num As Integer
        Dim quotient As Integer
        Dim bin_src_ip(0 To 31) As Byte
        Dim bin_dst_ip(0 To 31) As Byte
        Dim bin_ip_swild(0 To 31) As Byte
        Dim bin_ip_dwild(0 To 31) As Byte
        Dim bin_ip_smask(0 To 31) As Byte
        Dim bin_ip_dmask(0 To 31) As Byte
        Dim srcip_add() As String
        Dim dstip_add() As String
        Dim swcmask_add() As String
        Dim dwcmask_add() As String
        Dim s_msk_add() As String
        Dim d_msk_add() As String
        '******************************************************************
        srcip_add = Split(sip, ".")
        dstip_add = Split(dip, ".")
        swcmask_add = Split(ip_swild, ".")
        dwcmask_add = Split(ip_dwild, ".")
        s_msk_add = Split(swildmask, ".")
        d_msk_add = Split(dwildmask, ".")

        Dim y As Integer
        Dim x As Integer
        y = 31
        For x = 3 To 0 Step -1
            num = srcip_add(x)
            Do
                bin_src_ip(y) = num Mod 2
                y = y - 1
                quotient = num \ 2
                If quotient = 0 Or quotient = 1 Then
                    bin_src_ip(y) = quotient
                    y = 8 * x - 1
                    Exit Do
                Else
                    num = quotient
                End If
            Loop
        Next
        y = 31
        For x = 3 To 0 Step -1
            num = dstip_add(x)
            Do
                bin_dst_ip(y) = num Mod 2
                y = y - 1
                quotient = num \ 2
                If quotient = 0 Or quotient = 1 Then
                    bin_dst_ip(y) = quotient
                    y = 8 * x - 1
                    Exit Do
                Else
                    num = quotient
                End If
            Loop
        Next
        y = 31
        For x = 3 To 0 Step -1
            num = swcmask_add(x)
            Do
                bin_ip_swild(y) = num Mod 2
                y = y - 1
                quotient = num \ 2
                If quotient = 0 Or quotient = 1 Then
                    bin_ip_swild(y) = quotient
                    y = 8 * x - 1
                    Exit Do
                Else
                    num = quotient
                End If
            Loop
        Next
        y = 31
        For x = 3 To 0 Step -1
            num = dwcmask_add(x)
            Do
                bin_ip_dwild(y) = num Mod 2
                y = y - 1
                quotient = num \ 2
                If quotient = 0 Or quotient = 1 Then
                    bin_ip_dwild(y) = quotient
                    y = 8 * x - 1
                    Exit Do
                Else
                    num = quotient
                End If
            Loop
        Next
        y = 31
        For x = 3 To 0 Step -1
            num = s_msk_add(x)
            Do
                bin_ip_smask(y) = num Mod 2
                y = y - 1
                quotient = num \ 2
                If quotient = 0 Or quotient = 1 Then
                    bin_ip_smask(y) = quotient
                    y = 8 * x - 1
                    Exit Do
                Else
                    num = quotient
                End If
            Loop
        Next
        y = 31
        For x = 3 To 0 Step -1
            num = d_msk_add(x)
            Do
                bin_ip_dmask(y) = num Mod 2
                y = y - 1
                quotient = num \ 2
                If quotient = 0 Or quotient = 1 Then
                    bin_ip_dmask(y) = quotient
                    y = 8 * x - 1
                    Exit Do
                Else
                    num = quotient
                End If
            Loop
        Next
        '***************************************************************
        For x = 0 To 31 Step 1
            If bin_ip_smask(x) = 0 Then  'check for significant bit in the mask
                If Not bin_src_ip(x) = bin_ip_swild(x) Then
                    Return False
                End If
            End If
            ' Source and destination bits are tested at the same position in one pass, so
            ' whichever side differs first returns False.
            If bin_ip_dmask(x) = 0 Then  'check for significant bit in the mask
                If Not bin_dst_ip(x) = bin_ip_dwild(x) Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Collects the interface addresses that fetch_srcinterfacesdet counts, applying the same
    ''' filter. src_interfaces must be that count from a call with the same protocol and shared
    ''' state; the array has exactly that many slots, i indexes them in read order, and a count of 0
    ''' gives an empty array.
    ''' </summary>
    Private Function fetch_sourceipaddresses(ByVal src_interfaces As Integer, ByVal protocol As String) As String()
        Dim rs1 As OleDbDataReader
        Dim com As OleDbCommand
        Dim src_interfaceip(0 To src_interfaces - 1) As String
        Dim i As Integer
        Dim intfip As String
        Dim rout_bool As Boolean
        Dim newbool As Boolean
        Dim k As Integer
        '*************************************************************************************

        com = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip]," _
                                & "[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] " _
                                & "FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)

        rs1 = com.ExecuteReader
        Do Until rs1.Read = False
            ' Once a previous hop is known (ip_prev not empty), an interface also needs
            ' check_routing to confirm its routing protocol; when protocol differs from src_prot
            ' or src_prot is empty, newbool stays False and no row is taken.
            If Not ip_prev = ("") Then
                newbool = False
                intfip = rs1.Item(1)
                If protocol = src_prot And Not (src_prot = "") Then
                    newbool = check_routing(protocol, intfip)   'goes to check_routing function where routing params are checked
                End If
                ' Keeps interfaces of src_dev that have a real address (not "UA" or empty), are
                ' neither the current nor the previous hop, and have int_status True.
                If rs1.Item(0) = src_dev And (Not rs1.Item(1) = "UA" And Not rs1.Item(1) = "") And Not rs1.Item(1) = ip_current And Not rs1.Item(1) = ip_prev And rs1.Item(5) = True And newbool Then
                    rout_bool = False
                    ' An address already in all_paths is skipped only while the walk is still on
                    ' its starting device, that is while start_dev equals src_dev.
                    For k = 0 To UBound(all_paths) Step 1
                        If rs1.Item(1) = all_paths(k) And start_dev = src_dev Then
                            rout_bool = True
                            Exit For
                        End If
                    Next
                    If rout_bool = False Then
                        src_interfaceip(i) = rs1.Item(1)
                        i = i + 1
                    End If
                End If
            Else
                If rs1.Item(0) = src_dev And (Not rs1.Item(1) = "UA" And Not rs1.Item(1) = "") And Not rs1.Item(1) = ip_current And Not rs1.Item(1) = ip_prev And rs1.Item(5) = True Then
                    rout_bool = False
                    For k = 0 To UBound(all_paths) Step 1
                        If rs1.Item(1) = all_paths(k) And start_dev = src_dev Then
                            rout_bool = True
                            Exit For
                        End If
                    Next

                    If rout_bool = False Then
                        src_interfaceip(i) = rs1.Item(1)
                        i = i + 1
                    End If
                End If
            End If
        Loop
        rs1.Close()
        '*************************************************************************************
        Return src_interfaceip
    End Function

    ''' <summary>
    ''' Counts the candidate interfaces of src_dev under the same rules as fetch_sourceipaddresses,
    ''' so the caller can size the array that function fills. For example, three interfaces that are
    ''' up, where one is ip_current and ip_prev is empty, give 2.
    ''' </summary>
    Private Function fetch_srcinterfacesdet(ByVal protocol As String) As Integer
        Dim rs1 As OleDbDataReader
        Dim com As OleDbCommand
        Dim intfip As String
        Dim rout_bool As Boolean
        Dim newbool1 As Boolean
        Dim count1 As Integer
        Dim m As Integer
        Dim n As Integer
        com = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip]," _
                                & "[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] " _
                                & "FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        rs1 = com.ExecuteReader
        Do Until rs1.Read = False
            ' This branch and the next must stay in step with the matching branches in
            ' fetch_sourceipaddresses, or the count and the filled array will disagree.
            If Not ip_prev = ("") Then
                newbool1 = False
                intfip = rs1.Item(1)
                If protocol = src_prot And Not (src_prot = "") Then
                    newbool1 = check_routing(protocol, intfip)   'goes to check_routing function where routing params are checked
                End If
                If rs1.Item(0) = src_dev And (Not rs1.Item(1) = "UA" And Not rs1.Item(1) = "") And Not rs1.Item(1) = ip_current And Not rs1.Item(1) = ip_prev And rs1.Item(5) = True And newbool1 Then
                    rout_bool = False
                    For m = 0 To UBound(all_paths) Step 1
                        If rs1.Item(1) = all_paths(m) And start_dev = src_dev Then
                            rout_bool = True
                            Exit For
                        End If
                    Next
                    If rout_bool = False Then
                        count1 = count1 + 1
                    End If
                End If
            Else
                If rs1.Item(0) = src_dev And (Not rs1.Item(1) = "UA" And Not rs1.Item(1) = "") And Not rs1.Item(1) = ip_current And Not rs1.Item(1) = ip_prev And rs1.Item(5) = True Then
                    rout_bool = False
                    For n = 0 To UBound(all_paths) Step 1
                        If rs1.Item(1) = all_paths(n) And start_dev = src_dev Then
                            rout_bool = True
                            Exit For
                        End If
                    Next
                    If rout_bool = False Then
                        count1 = count1 + 1
                    End If
                End If
            End If
        Loop
        rs1.Close()
        Return count1
    End Function

    ''' <summary>
    ''' Returns True when the routing table row for ipadd lists prot as its network protocol. Only
    ''' the first row is read, and Item(0) is read straight after Read, so rout_tabl is expected to
    ''' hold a row for each address passed in.
    ''' </summary>
    Public Function check_routing(ByVal prot As String, ByVal ipadd As String) As Boolean
        Dim com As OleDbCommand
        Dim rs As OleDbDataReader
        Dim rstbool As Boolean
        com = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", con)
        com.Parameters.AddWithValue("@ip", If(ipadd, ""))
        rs = com.ExecuteReader
        rs.Read()
        If rs.Item(0) = prot Then
            rstbool = True
        End If
        rs.Close()
        Return rstbool
    End Function
End Module
