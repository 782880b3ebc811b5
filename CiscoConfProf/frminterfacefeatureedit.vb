Public Class frminterfacefeatureedit
    ''' <summary>
    ''' Address the dialog was opened with. Load may replace it with a looked-up value when it is
    ''' "UA", and fetch_interface_status then uses the resulting value as its key into the IP table,
    ''' so that replacement must happen before the status lookup.
    ''' </summary>
    Private devipadd As String
    ''' <summary>
    ''' Mask the dialog was opened with. It follows the same "UA" replacement in Load as devipadd,
    ''' and the two are only ever displayed together.
    ''' </summary>
    Private devmaskadd As String

    ''' <summary>
    ''' Only keeps the two strings. Nothing is shown until Load, which decides whether these values,
    ''' a looked-up pair, or nothing fills the address boxes.
    ''' </summary>
    Public Sub New(ByVal intipadd As String, ByVal intmaskadd As String)
        InitializeComponent()
        devipadd = intipadd
        devmaskadd = intmaskadd
    End Sub

    ''' <summary>
    ''' Closes without building any command or touching the answer tables; the FormClosing handler
    ''' still runs.
    ''' </summary>
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reacts only to user-initiated closes by clearing the shared flag blnbutendis. A close for
    ''' any other reason, such as application shutdown, leaves the flag as it was.
    ''' </summary>
    Private Sub frminterfacefeatureedit_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing

                blnbutendis = False


        End Select
    End Sub

    Private Sub frminterfacefeatureedit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Selecting index 0 requires the combo box to hold at least one item when the form loads;
        ' with an empty list this assignment throws.
        cboipadd.SelectedIndex = 0


        ' The gateway controls start hidden and are shown only when dev_used_ind is 3. butok_Click
        ' later tests grpdefgateway.Visible to decide whether a gateway command is built, so this
        ' visibility controls behaviour as well as layout.
        lbldefgateway.Visible = False
        grpdefgateway.Visible = False


        ' In this mode the gateway is read from the variables table before any other field, so a
        ' stored gateway appears even when the interface address is unknown.
        If (dev_used_ind = 3) Then
            lbldefgateway.Visible = True
            grpdefgateway.Visible = True
            fetch_defgatewayaddress()
        End If


        ' A "UA" address from the caller triggers a lookup only for interface names containing
        ' ETHERNET, matched case-insensitively through UCase; "FastEthernet0", for example,
        ' contains it. For any other interface name, a "UA" address leaves the address boxes
        ' empty.
        If devipadd = "UA" Then
            If InStr(UCase(interface_type), "ETHERNET") > 0 Or InStr(UCase(interface_type), "FASTETHERNET") > 0 Then
                devipadd = fnd_dhcp_add(interface_type, deviceused)
                devmaskadd = fnd_dhcp_maskadd(interface_type, deviceused)
                ' Both looked-up values must differ from "UA" before either is shown. A found
                ' address with a missing mask leaves both boxes empty, while devipadd and
                ' devmaskadd still hold the looked-up values.
                If Not devipadd = "UA" And Not devmaskadd = "UA" Then
                    dispipadd(devipadd)
                    dispipmask(devmaskadd)
                End If

            End If
        ElseIf InStr(UCase(interface_type), "LOOPBACK") = 0 Then

            dispipadd(devipadd)
            dispipmask(devmaskadd)

        End If
        ' Each lookup fills its own control. Their relative order matters only because
        ' fetch_interface_status keys on devipadd as settled by the code above.
        fetch_loopbackadress()
        fetch_interface_status()
        fetch_encap_type()
        fetch_bandwidthforinterface()
        fetch_keepalives()
        fetch_clockrate_forinterface()
        ' The title uses interfacetype_wizard, the same name butok_Click writes into the commands
        ' and answer strings, rather than interface_type, which the lookups use.
        Me.Text = "Interface Feature Edit Dialog" & " - " & interfacetype_wizard
        txtipadd1.Focus()

    End Sub
    ''' <summary>
    ''' Reads the keepalive column of the first row joining int_device to int_det for this device
    ''' and interface name. A Nothing key is sent as an empty string, so both parameters are always
    ''' bound.
    ''' </summary>
    Private Sub fetch_keepalives()
        Dim comm As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim keepalive As String = ""
        comm = New OleDb.OleDbCommand("SELECT int_det.keepalive FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
        ' OLE DB binds "?" markers by position, not by name, so these AddWithValue calls must stay
        ' in marker order: device name first, interface name second.
        comm.Parameters.AddWithValue("?", If(deviceused, ""))
        comm.Parameters.AddWithValue("?", If(interface_type, ""))

        reader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            ' With no matching row, keepalive stays empty and the box is set to empty text. The
            ' stored marker "Not Set" leaves the box untouched, so only a real stored value is
            ' shown.
            keepalive = reader.Item(0)

        End If
        reader.Close()
        If Not keepalive = "Not Set" Then
            txtkeepalives.Text = keepalive
        End If
    End Sub

    ''' <summary>
    ''' Same lookup pattern as fetch_keepalives, on the bandwidth column; for example a stored
    ''' "1544" lands in txtbandwidth unchanged, while "Not Set" is skipped.
    ''' </summary>
    Private Sub fetch_bandwidthforinterface()
        Dim comm As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim bw As String = ""
        comm = New OleDb.OleDbCommand("SELECT int_det.bandwidth FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
        comm.Parameters.AddWithValue("?", If(deviceused, ""))
        comm.Parameters.AddWithValue("?", If(interface_type, ""))

        reader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            bw = reader.Item(0)

        End If
        reader.Close()
        If Not bw = "Not Set" Then
            txtbandwidth.Text = bw
        End If
    End Sub
    ''' <summary>
    ''' Same lookup pattern on the clock_rate column. When no row matches, clockratee stays empty
    ''' and the box ends up empty.
    ''' </summary>
    Private Sub fetch_clockrate_forinterface()
        Dim comm As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim clockratee As String = ""
        comm = New OleDb.OleDbCommand("SELECT int_det.clock_rate FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
        comm.Parameters.AddWithValue("?", If(deviceused, ""))
        comm.Parameters.AddWithValue("?", If(interface_type, ""))

        reader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            clockratee = reader.Item(0)

        End If
        reader.Close()
        If Not clockratee = "Not Set" Then
            txtclockrate.Text = clockratee
        End If
    End Sub
    ''' <summary>
    ''' Looks up the first IP-table row for this device whose interface name starts with "loopback".
    ''' functoret_devindex yields 0 when the device is not found, and that 0 then goes into the
    ''' WHERE clause as it stands.
    ''' </summary>
    Private Sub fetch_loopbackadress()
        Dim comm As OleDb.OleDbCommand
        Dim devindex As Integer
        devindex = functoret_devindex()
        Dim reader As System.Data.OleDb.OleDbDataReader
        Dim loopbkadd As String = ""
        Dim loopbkmaskadd As String = ""
        ' The table name comes from riptbl and the Integer device index is concatenated into the
        ' SQL. Only the first matching row is read, even if the device has several loopback rows.
        comm = New OleDb.OleDbCommand("select ip,mask from " & riptbl & " where ref=" & devindex & " and " & "int_name like 'loopback%'", con)

        reader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            loopbkadd = reader.Item(0)
            loopbkmaskadd = reader.Item(1)
        End If
        reader.Close()
        ' Address and mask are checked separately against empty text and the "UA" marker, so one
        ' can be shown while the other stays blank.
        If Not loopbkadd = "" And Not loopbkadd = "UA" Then
            disploopbackadd(loopbkadd)
        End If
        If Not loopbkmaskadd = "" And Not loopbkmaskadd = "UA" Then
            disploopbackmaskadd(loopbkmaskadd)
        End If

    End Sub
    '********************************************
    ' THIS FUNCTION IS USED TO FETCH THE DEFAULT GATEWAY ADDRESS FROM THE VIRTUAL ENVIRONMENT TABLE
    ' AND DISPLAY THE DEFAULT GATEWAY ADDRESS IN DEFAULT GATEWAY TEXT BOX IF PRESENT, THE ENTIRE IP ADDRESS IS 
    'BROKEN INTO THE FORMAT FOR DISPLAYING IP ADDRESSES IN IP ADDRESS FORMAT
    ''*************************************************************************************
    Private Sub fetch_defgatewayaddress()
        Dim dtttable As New DataTable
        Dim strdefgateway As String = ""
        Dim colname As String = ""
        Dim dadapterr As OleDb.OleDbDataAdapter
        ' Loads every row whose Config_Variable is default_gateway into a DataTable, so the values
        ' below are read from memory after the adapter has finished with the connection.
        dadapterr = New OleDb.OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'default_gateway' ", con)
        dadapterr.Fill(dtttable)

        ' Each column name is compared with the device name, so a device's gateway sits in the
        ' column named after it; vbTextCompare lets "Router1" match a column named "router1".
        For Each drow As DataRow In dtttable.Rows
            For Each col As DataColumn In dtttable.Columns
                colname = col.ColumnName
                If StrComp(colname, deviceused, vbTextCompare) = 0 Then
                    strdefgateway = drow(col)
                    Exit For
                End If
            Next
            ' Only the first row is examined, because the outer loop always exits after one pass.
            ' With no rows strdefgateway stays empty and nothing is shown.
            Exit For
        Next

        ' Empty text and the markers "UA", "NA" and "Unassigned" all count as no gateway, leaving
        ' the four boxes blank.
        If Not strdefgateway = "" And Not strdefgateway = "UA" And Not strdefgateway = "NA" And Not strdefgateway = "Unassigned" Then
            disp_defgatewayipadd(strdefgateway)

        End If
    End Sub
    '**************************************
    'THIS FUNCTION DISPLAYS THE DEFAULT GATEWAY ADDRESS IN DEFAULT GATEWAY TEXT BOX 
    '********************************************************************************
    Private Sub disp_defgatewayipadd(ByVal strdefgatewayipadd As String)
        Dim tempdefgatewyaddress() As String
        tempdefgatewyaddress = Split(strdefgatewayipadd, ".")
        If UBound(tempdefgatewyaddress) > 0 Then
            txtdefgate1.Text = tempdefgatewyaddress(0)
            txtdefgate2.Text = tempdefgatewyaddress(1)
            txtdefgate3.Text = tempdefgatewyaddress(2)
            txtdefgate4.Text = tempdefgatewyaddress(3)
        End If

    End Sub

    ''' <summary>
    ''' Reads column index 11 of a SELECT * over the join. Which field that is depends on the column
    ''' order of int_device followed by int_det, so adding or reordering columns in either table
    ''' changes it.
    ''' </summary>
    Private Sub fetch_encap_type()
        Dim comm As OleDb.OleDbCommand
        Dim reader As System.Data.OleDb.OleDbDataReader
        Dim strencap As String = ""
        comm = New OleDb.OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name=?", con)
        comm.Parameters.AddWithValue("?", If(deviceused, ""))
        comm.Parameters.AddWithValue("?", If(interface_type, ""))
        reader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            strencap = reader.Item(11)
        End If
        reader.Close()

    End Sub

    ''' <summary>
    ''' Finds the interface status by its address and the device index. With no match,
    ''' interfacestatus keeps its default False and the combo shows "Disable"; any True value shows
    ''' "Enable".
    ''' </summary>
    Private Sub fetch_interface_status()
        Dim comm As OleDb.OleDbCommand
        Dim reader As System.Data.OleDb.OleDbDataReader
        Dim devindex As Integer
        Dim interfacestatus As Boolean
        devindex = functoret_devindex()
        ' devipadd here is the value left by Load's "UA" handling. The reader is closed only after
        ' the combo text is set.
        comm = New OleDb.OleDbCommand("select int_status from " & riptbl & " where ip=? and ref=" & devindex, con)
        comm.Parameters.AddWithValue("?", If(devipadd, ""))
        reader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            interfacestatus = reader.Item(0)
        End If
        If interfacestatus = True Then
            cbointstatus.Text = "Enable"
        Else
            cbointstatus.Text = "Disable"
        End If
        reader.Close()
    End Sub
    ''' <summary>
    ''' Returns the first column of the first device-table row whose dev_name equals deviceused.
    ''' With no row it returns the Integer default 0, which callers put into their WHERE clauses as
    ''' it stands.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim comm As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim devindex As Integer
        comm = New OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        comm.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            devindex = reader.Item(0)
        End If
        reader.Close()
        Return devindex
    End Function
    Private Sub dispipadd(ByVal pcipadd As String)
        Dim ipadd() As String
        ipadd = Split(pcipadd, ".")
        If UBound(ipadd) > 0 Then
            txtipadd1.Text = ipadd(0)
            txtipadd2.Text = ipadd(1)
            txtipadd3.Text = ipadd(2)
            txtipadd4.Text = ipadd(3)
        End If


    End Sub
    ''' <summary>
    ''' Same splitting as dispipadd, for the loopback address boxes. It is called only when
    ''' fetch_loopbackadress found a value other than empty text or "UA".
    ''' </summary>
    Private Sub disploopbackadd(ByVal pcipadd As String)

        Dim ipadd() As String
        ipadd = Split(pcipadd, ".")
        If UBound(ipadd) > 0 Then
            txtloopback1.Text = ipadd(0)
            txtloopback2.Text = ipadd(1)
            txtloopback3.Text = ipadd(2)
            txtloopback4.Text = ipadd(3)
        End If

    End Sub
    Private Sub disploopbackmaskadd(ByVal pcipadd As String)

        Dim ipadd() As String
        ipadd = Split(pcipadd, ".")
        If UBound(ipadd) > 0 Then
            txtloopbacksubmask1.Text = ipadd(0)
            txtloopbacksubmask2.Text = ipadd(1)
            txtloopbacksubmask3.Text = ipadd(2)
            txtloopbacksubmask4.Text = ipadd(3)
        End If

    End Sub


    Private Sub dispipmask(ByVal pcmaskadd As String)
        Dim ipadd() As String
        ipadd = Split(pcmaskadd, ".")
        If UBound(ipadd) > 0 Then
            txtsubnetmask1.Text = ipadd(0)
            txtsubnetmask2.Text = ipadd(1)
            txtsubnetmask3.Text = ipadd(2)
            txtsubnetmask4.Text = ipadd(3)
        End If

    End Sub


    ''' <summary>
    ''' Builds and sends commands in one of two modes, chosen by dev_used_ind. query_rec and prompt
    ''' are set before each call to multicmdlevelcheck2 or commandcheck1. Any validation failure
    ''' shows a message and exits before Me.Close, so the dialog stays open with the user's input
    ''' intact.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim readip As Boolean
        Dim intpos As Integer

        Dim loopbacksubmask As String = ""
        Dim loopbackaddstr As String = ""

        'THIS VARIABLE USED FOR SAVING INTERFACE IP ADDRESS IF ADDED IN A VARIABLE
        Dim interfaceipadd As String
        interfaceipadd = ""
        Dim interfacesubnetmask As String
        interfacesubnetmask = ""
        Dim strdefgatewayipadd As String = ""

        'VALIDATING THE VALUES ENTERED IN KEEPALIVE, BANDWIDTH AND  CLOCKRATE TEXT BOX
        If validateipmaskdefgateway() = False Then
            Exit Sub
        End If

        ' This local hides the shared interface_type used by Load and the fetch methods, so every
        ' check and command in this handler uses interfacetype_wizard's value instead.
        Dim interface_type As String
        'for setting the promp varible
        If dev_used_ind = 3 Then
            ' Any non-empty box produces the joined string, so partial input such as 10, empty,
            ' empty, empty becomes "10..." and is left for CheckValidate to judge.
            If Not txtipadd1.Text = "" Or Not txtipadd2.Text = "" Or Not txtipadd3.Text = "" Or Not txtipadd4.Text = "" Then
                interfaceipadd = txtipadd1.Text & "." & txtipadd2.Text & "." & txtipadd3.Text & "." & txtipadd4.Text
            End If
            If Not txtsubnetmask1.Text = "" Or Not txtsubnetmask2.Text = "" Or Not txtsubnetmask3.Text = "" Or Not txtsubnetmask4.Text = "" Then
                interfacesubnetmask = txtsubnetmask1.Text & "." & txtsubnetmask2.Text & "." & txtsubnetmask3.Text & "." & txtsubnetmask4.Text
            End If

            ' In this mode the prompt is ":" and only the address and gateway commands are built;
            ' status, keepalive, bandwidth, clock rate and loopback are not sent.
            prompt = ":"
            interface_type = interfacetype_wizard
            ' When the address is empty this block is skipped and control drops to the final
            ' Me.Close, so nothing is sent and no answers are checked.
            If Not interfaceipadd = "" Then
                If CheckValidate(interfaceipadd) = False Then
                    MsgBox("Invalid ip address", vbOKOnly, "CYDEVEX")
                    Exit Sub
                End If
                If CheckValidate(interfacesubnetmask) = False Then
                    MsgBox("Invalid subnet mask address", vbOKOnly, "CYDEVEX")
                    Exit Sub
                End If
                ' The duplicate test runs after both syntax checks, so a malformed address is
                ' reported as invalid rather than as already taken.
                If check_iprepeat(interfaceipadd, deviceused, interface_type) Then
                    MsgBox("This address is already assigned to some other device,please choose another address", vbOKOnly, "CYDEVEX")
                    Exit Sub
                End If
                query_rec = "ip address " & interfaceipadd & " " & interfacesubnetmask
                Call multicmdlevelcheck2()
                ' The gateway is sent only while its group is visible, which Load makes true in
                ' this mode. An empty gateway is allowed and sends nothing.
                If grpdefgateway.Visible Then
                    If Not txtdefgate1.Text = "" Or Not txtdefgate2.Text = "" Or Not txtdefgate3.Text = "" Or Not txtdefgate4.Text = "" Then
                        strdefgatewayipadd = txtdefgate1.Text & "." & txtdefgate2.Text & "." & txtdefgate3.Text & "." & txtdefgate4.Text
                    End If
                    If Not strdefgatewayipadd = "" Then
                        If Not CheckValidate(strdefgatewayipadd) Then
                            MsgBox("Enter valid default gateway address", vbOKOnly, "CYDEVEX")
                            Exit Sub
                        End If
                        prompt = ":"
                        query_rec = "ip default-gateway " & strdefgatewayipadd
                        Call multicmdlevelcheck2()
                    End If

                End If


                ' Answers are checked only after all commands of this mode have been issued, so
                ' the compared values are the ones just sent. The Exit Sub keeps control from
                ' reaching the second Me.Close below.
                checkfor_useranswers()
                Me.Close()

                Exit Sub
            End If

        Else
            interface_type = interfacetype_wizard
            ' A dot in the interface name marks a subinterface: "Ethernet0.1" gives
            ' "(config-subif)#" and "Ethernet0" gives "(config-if)#". This prompt also decides
            ' whether the duplicate check below runs.
            intpos = InStr(interface_type, ".")
            If intpos > 0 Then
                prompt = "(config-subif)#"
            Else
                prompt = "(config-if)#"

            End If

            If Not txtipadd1.Text = "" Or Not txtipadd2.Text = "" Or Not txtipadd3.Text = "" Or Not txtipadd4.Text = "" Then
                interfaceipadd = txtipadd1.Text & "." & txtipadd2.Text & "." & txtipadd3.Text & "." & txtipadd4.Text
            End If

            If Not txtsubnetmask1.Text = "" Or Not txtsubnetmask2.Text = "" Or Not txtsubnetmask3.Text = "" Or Not txtsubnetmask4.Text = "" Then
                interfacesubnetmask = txtsubnetmask1.Text & "." & txtsubnetmask2.Text & "." & txtsubnetmask3.Text & "." & txtsubnetmask4.Text
            End If
            If Not interfaceipadd = "" Then
                If CheckValidate(interfaceipadd) = False Then
                    MsgBox("invalid ip address", vbOKOnly, "CYDEVEX")
                    Exit Sub
                End If

                ' In this mode an empty mask gets its own message before CheckValidate sees it.
                If interfacesubnetmask = "" Then
                    MsgBox("please enter mask address", vbOKOnly, "CYDEVEX")
                    Exit Sub
                End If


                If CheckValidate(interfacesubnetmask) = False Then
                    MsgBox("Enter valid subnet mask", vbOKOnly, "CYDEVEX")
                    Exit Sub
                End If

                ' Only main interfaces are checked for duplicates; a subinterface address goes
                ' straight to the command.
                If prompt = "(config-if)#" Then
                    If check_iprepeat(interfaceipadd, deviceused, interface_type) Then
                        MsgBox("This address is already assigned to some othe device,please choose another address", vbOKOnly, "CYDEVEX")
                        Exit Sub
                    End If

                End If
                query_rec = "ip address " & interfaceipadd & " " & interfacesubnetmask
                Call multicmdlevelcheck2()

            End If

            ' The combo box rejects typed keys, so its text comes from Load or from its list.
            ' "Enable" goes through multicmdlevelcheck2, while "Disable" goes through
            ' commandcheck1, both under the prompt chosen above.
            If Not cbointstatus.Text = "" Then
                If cbointstatus.Text = "Enable" Then
                    query_rec = "no shutdown"
                    Call multicmdlevelcheck2()
                ElseIf cbointstatus.Text = "Disable" Then
                    query_rec = "shutdown"
                    Call commandcheck1()
                End If
            End If

            If Not txtkeepalives.Text = "" Then
                ' Keepalive, bandwidth and clock rate each set "(config-if)#" before their call,
                ' even for a subinterface; for example a keepalive of 10 produces "keepalive 10".
                prompt = "(config-if)#"

                query_rec = "keepalive" & " " & txtkeepalives.Text
                Call multicmdlevelcheck2()
            End If
            If Not txtbandwidth.Text = "" Then
                query_rec = "bandwidth" & " " & txtbandwidth.Text
                prompt = "(config-if)#"

                Call multicmdlevelcheck2()
            End If
            If Not txtclockrate.Text = "" Then
                ' The command keyword is two words, so a clock rate of 64000 produces "clock rate
                ' 64000".
                query_rec = "clock rate" & " " & txtclockrate.Text
                prompt = "(config-if)#"

                Call multicmdlevelcheck2()
            End If
            ' response is shared state. Any text other than "nill" or empty is shown and then
            ' reset to "nill", and the handler exits with the dialog open, skipping the management
            ' list, the loopback commands and the answer check.
            If Not response = "nill" And Not response = "" Then
                MsgBox(response)
                response = "nill"

                Exit Sub

            End If

            Dim i As Integer
            ' strmanageip keeps one spare slot at its end: the scan stops before the last index,
            ' and a new address is written into that slot before the array grows by one. For
            ' example, length 3 holding A, B and a spare: adding C writes index 2, and ReDim
            ' Preserve makes length 4 with index 3 spare. With UBound 0 the scan is skipped and
            ' the address goes into index 0.
            If UBound(strmanageip) > 0 Then
                For i = 0 To UBound(strmanageip) - 1
                    If strmanageip(i) = interfaceipadd Then
                        readip = True
                        Exit For

                    End If
                Next
            End If

            If readip = False Then
                strmanageip((UBound(strmanageip))) = interfaceipadd
                ReDim Preserve strmanageip(UBound(strmanageip) + 1)
            End If

            ' The loopback fields are optional; this block runs only when at least one loopback
            ' address box has text.
            If Not txtloopback1.Text = "" Or Not txtloopback2.Text = "" Or Not txtloopback3.Text = "" Or Not txtloopback4.Text = "" Then
                loopbackaddstr = txtloopback1.Text & "." & txtloopback2.Text & "." & txtloopback3.Text & "." & txtloopback4.Text
            End If

            If Not loopbackaddstr = "" Then
                If CheckValidate(loopbackaddstr) = False Then
                    MsgBox("invalid loopback address", vbOKOnly, "CYDEVEX")
                    Exit Sub
                End If
                loopbacksubmask = txtloopbacksubmask1.Text & "." & txtloopbacksubmask2.Text & "." & txtloopbacksubmask3.Text & "." & txtloopbacksubmask4.Text
                If loopbacksubmask = "" Then
                    MsgBox("Please enter loopback mask address", vbOKOnly, "CYDEVEX")
                    Exit Sub
                End If
                ' Both the loopback address and its mask must pass CheckValidate before the
                ' duplicate test below.
                If CheckValidate(loopbacksubmask) = False Then
                    MsgBox("invalid loopback mask address", vbOKOnly, "CYDEVEX")
                    Exit Sub
                End If
                ' The duplicate test runs before the loopback interface command and its
                ' address command.
                If check_iprepeatfuncfor_loopbackaddress(loopbackaddstr) Then
                    MsgBox("This loopback address is already assigned to some othe device or interface,choose another address", vbOKOnly, "CYDEVEX")
                    Exit Sub
                End If
                ' Each command is issued with the prompt of its level: the interface command at
                ' "(config)#", then the address command at "(config-if)#". The address command
                ' follows the interface command.
                prompt = "(config)#"
                query_rec = "interface loopback 0"
                Call multicmdlevelcheck2()
                query_rec = "ip address" & " " & loopbackaddstr & " " & loopbacksubmask
                prompt = "(config-if)#"
                Call multicmdlevelcheck2()
            End If
            ' Answer checking runs only after the last command of this mode; any exit above skips
            ' it.
            checkfor_useranswers()
        End If
        Me.Close()


    End Sub
    ''' <summary>
    ''' Rebuilds the matching value from the form for each expected answer of this lab and device.
    ''' When it equals the expected text, ignoring case, the method sets userans on that answer.
    ''' After each match it asks checkfor_corans whether all answers are now set, and if so,
    ''' update_labanswerstable records success.
    ''' </summary>
    Private Sub checkfor_useranswers()
        Dim comm1 As OleDb.OleDbCommand
        Dim comm As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader

        Dim loopbackadd As String
        Dim loopbackmask As String
        Dim loopbackaddpar As String
        Dim loopbkadd As String
        Dim intname As String
        Dim par As String
        Dim currsubiptext As String = ""
        Dim cursvalue As String = ""
        Dim masktext As String = ""
        Dim defgatewayadd As String
        cursvalue = ""
        masktext = ""
        ' gblnlabsuccess is cleared on every call and set again only by update_labanswerstable.
        ' Afterwards it is True only if this call moved the lab's labsuccess from false.
        gblnlabsuccess = False
        ' gintlabind is concatenated into the SQL, while the device name is a bound parameter. The
        ' column positions read below (1, 2, 3 and 5) depend on the column order of
        ' LabGUI_CorAnswers.
        comm = New OleDb.OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        comm.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = comm.ExecuteReader
        While (reader.Read())

            par = reader.Item(1)
            intname = reader.Item(2)
            loopbkadd = reader.Item(3)
            loopbackaddpar = reader.Item(5)
            ' Only rows whose second column equals deviceused are compared, and the kind name in
            ' the sixth column decides how the form value is composed.
            If par = deviceused Then
                If loopbackaddpar = "staticipadd" Then
                    If Not txtipadd1.Text = "" Or Not txtipadd2.Text = "" Or Not txtipadd3.Text = "" Or Not txtipadd4.Text = "" Then
                        currsubiptext = txtipadd1.Text & "." & txtipadd2.Text & "." & txtipadd3.Text & "." & txtipadd4.Text
                    End If

                    If Not txtsubnetmask1.Text = "" Or Not txtsubnetmask2.Text = "" Or Not txtsubnetmask3.Text = "" Or Not txtsubnetmask4.Text = "" Then
                        masktext = txtsubnetmask1.Text & "." & txtsubnetmask2.Text & "." & txtsubnetmask3.Text & "." & txtsubnetmask4.Text
                    End If
                    cursvalue = interfacetype_wizard & "#" & currsubiptext & "#" & masktext

                ElseIf loopbackaddpar = "interfacestatus" Then
                    ' Status, keepalive, bandwidth and clock rate share one form, interface name,
                    ' "#", then the field text; for example "Ethernet0#Enable" or
                    ' "Ethernet0#64000".
                    cursvalue = interfacetype_wizard & "#" & cbointstatus.Text
                ElseIf loopbackaddpar = "keepalives" Then
                    cursvalue = interfacetype_wizard & "#" & txtkeepalives.Text
                ElseIf loopbackaddpar = "bandwidth" Then
                    cursvalue = interfacetype_wizard & "#" & txtbandwidth.Text
                ElseIf loopbackaddpar = "clockrate" Then
                    cursvalue = interfacetype_wizard & "#" & txtclockrate.Text

                ElseIf loopbackaddpar = "loopbackaddr" Then
                    loopbackadd = txtloopback1.Text & "." & txtloopback2.Text & "." & txtloopback3.Text & "." & txtloopback4.Text
                    loopbackmask = txtloopbacksubmask1.Text & "." & txtloopbacksubmask2.Text & "." & txtloopbacksubmask3.Text & "." & txtloopbacksubmask4.Text
                    cursvalue = loopbackadd & "#" & loopbackmask

                ElseIf loopbackaddpar = "defaultgateway" Then

                    defgatewayadd = txtdefgate1.Text & "." & txtdefgate2.Text & "." & txtdefgate3.Text & "." & txtdefgate4.Text
                    cursvalue = defgatewayadd
                End If
                ' UCase on both sides lets "ETHERNET0#ENABLE" match "Ethernet0#Enable". The UPDATE
                ' marks every row of this lab and device whose corans equals the expected text.
                If UCase(cursvalue) = UCase(loopbkadd) Then
                    comm1 = New OleDb.OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    comm1.Parameters.AddWithValue("?", If(deviceused, ""))
                    comm1.Parameters.AddWithValue("?", If(loopbkadd, ""))
                    comm1.ExecuteNonQuery()
                    If checkfor_corans() Then
                        update_labanswerstable()
                    End If
                End If

            End If
        End While
        reader.Close()
    End Sub
    ''' <summary>
    ''' Reads labsuccess for this lab and device. When it is false, or no row exists so the default
    ''' False stands, it sets gblnlabsuccess and writes labsuccess=yes, so success is recorded only
    ''' on the first completion.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim comm As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim lblansinfo As Boolean
        comm = New OleDb.OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        comm.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            lblansinfo = reader.Item(0)

        End If
        reader.Close()

        If lblansinfo = False Then
            gblnlabsuccess = True
            comm = New OleDb.OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            comm.Parameters.AddWithValue("?", If(deviceused, ""))
            comm.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Compares the number of expected answers for this lab and device with the number already
    ''' marked yes. For example, 4 rows with 4 marked returns True and 4 with 3 marked returns
    ''' False; with no rows both counts are 0 and it returns True.
    ''' </summary>
    Private Function checkfor_corans() As Boolean

        Dim comm As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        comm = New OleDb.OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        comm.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = comm.ExecuteReader
        ' count(*) always returns exactly one row, so Read is called without a HasRows check.
        reader.Read()
        Dim totalcorans As Integer = reader.Item(0)
        reader.Close()

        comm = New OleDb.OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        comm.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = comm.ExecuteReader
        reader.Read()
        Dim totaluserans As Integer = reader.Item(0)
        reader.Close()
        If totalcorans = totaluserans Then
            Return True


        Else
            Return False
        End If

    End Function
    Private Function validateipaddandmask(ByVal cmdval As String) As Boolean
        Dim i As Integer
        Dim n As Integer
        Dim strarray() As String

        If InStr(cmdval, "/") > 0 Then
            validateipaddandmask = False
        ElseIf Not condto_check_aplphanumeric(cmdval) Then
            validateipaddandmask = False
        Else


            strarray = Split(cmdval, ".")
            n = UBound(strarray)
            If n = 3 Then


                For i = 0 To n
                    ' The result is reset to False at the start of each part, so it ends True only
                    ' when the last part passes, and an empty part exits with False.
                    validateipaddandmask = False
                    If Not strarray(i) = "" Then
                        ' The character check above leaves only digits in each part, so comparing
                        ' the string with a number converts it without error.
                        If strarray(i) >= 0 And strarray(i) <= 255 Then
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
        End If

    End Function
    Private Function condto_check_aplphanumeric(ByVal cmdval As String) As Boolean
        condto_check_aplphanumeric = False
        Dim chleft As String
        Dim ascval As Integer
        Dim tempstr As String
        tempstr = cmdval
        For i = 1 To Len(cmdval)
            chleft = Microsoft.VisualBasic.Left(tempstr, 1)
            ascval = Asc(chleft)
            If ascval >= 48 And ascval <= 57 Or (ascval = 46) Then
                condto_check_aplphanumeric = True
            Else
                condto_check_aplphanumeric = False
                Exit For
            End If
            tempstr = Microsoft.VisualBasic.Right(tempstr, Len(tempstr) - 1)
        Next
        Return condto_check_aplphanumeric

    End Function

    ''' <summary>
    ''' Returns True when the loopback address is taken in one of three places: any IP-table
    ''' row of another device, the first row of the FastEthernet1_ip_address variable under another
    ''' device's column, or any subinterface address.
    ''' </summary>
    Private Function check_iprepeatfuncfor_loopbackaddress(ByVal iploopbackadd As String) As Boolean
        Dim comm As OleDb.OleDbCommand
        Dim dadapterr As OleDb.OleDbDataAdapter
        Dim rcvvaltext As String
        Dim reader As System.Data.OleDb.OleDbDataReader
        Dim dtttable As New DataTable
        Dim boolldipaddre As Boolean
        Dim countval As Integer
        Dim blneipadd As Boolean
        'check in radial device table
        comm = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where ip = ?", con)
        comm.Parameters.AddWithValue("?", If(iploopbackadd, ""))
        reader = comm.ExecuteReader
        countval = 0
        ' Rows belonging to the current device are not counted, so re-entering the device's own
        ' address is not reported as taken; each matching row of another device adds one.
        While (reader.Read())
            If Not reader.Item(0) = deviceused Then
                countval = countval + 1
            End If
        End While
        reader.Close()
        'check in vitual enviroment table
        dadapterr = New OleDb.OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        dadapterr.Fill(dtttable)
        boolldipaddre = False
        For Each drow As DataRow In dtttable.Rows
            For Each col As DataColumn In dtttable.Columns
                ' Every column of the row is read as text, including Config_Variable itself, but
                ' only a value equal to the loopback address under another device's column sets
                ' the flag.
                rcvvaltext = drow(col)
                If rcvvaltext = iploopbackadd And StrComp(col.ColumnName, deviceused, vbTextCompare) <> 0 Then
                    boolldipaddre = True
                    Exit For
                End If
            Next
            Exit For
        Next
        'check in sub interface table
        comm = New OleDb.OleDbCommand("SELECT subint_ip from " & frmaptble & " ", con)
        reader = comm.ExecuteReader
        blneipadd = False
        While (reader.Read())
            If (reader.Item(0) = iploopbackadd) Then
                blneipadd = True
                Exit While
            End If
        End While
        reader.Close()
        ' One hit of any kind is enough; for example no IP-table match and no variable match, but
        ' one subinterface match, still returns True.
        If countval >= 1 Or boolldipaddre Or blneipadd Then
            Return True
        Else
            Return False
        End If


    End Function
    ''' <summary>
    ''' Checks keepalive, bandwidth and clock rate only when they are non-empty. A keepalive or
    ''' bandwidth failure exits at once with the function's default False, while a clock rate
    ''' failure sets flg and falls through to Return flg, so at most one message is shown.
    ''' </summary>
    Private Function validateipmaskdefgateway() As Boolean
        Dim flg As Boolean
        flg = True
        If Not txtkeepalives.Text = "" Then
            If Not condtocheck_numeric(txtkeepalives.Text) Then
                MsgBox("Please enter valid keepalive timer", vbOKOnly, "CYDEVEX")
                flg = False
                Exit Function

            ElseIf Val(txtkeepalives.Text) > 3600 Then
                flg = False

                MsgBox("keepalive must be between 0 to 3600", vbOKOnly, "CYDEVEX")
                txtkeepalives.Text = ""
                txtkeepalives.Focus()
                Exit Function


            End If
        End If
        If Not txtbandwidth.Text = "" Then
            If Not condtocheck_numeric(txtbandwidth.Text) Then
                MsgBox("Please enter valid bandwidth", vbOKOnly, "CYDEVEX")
                flg = False
                Exit Function

            ElseIf Val(txtbandwidth.Text) < 0 Or Val(txtbandwidth.Text) > 44736 Then
                flg = False

                MsgBox("Bandwidth value must be between 0 to 44376", vbOKOnly, "CYDEVEX")
                txtbandwidth.Text = ""
                txtbandwidth.Focus()
                Exit Function
            End If
        End If

        If Not txtclockrate.Text = "" Then
            If Not condtocheck_numeric(txtclockrate.Text) Then
                MsgBox("Please enter valid clockrate", vbOKOnly, "CYDEVEX")
                flg = False
            ElseIf Val(txtclockrate.Text) < 300 Or Val(txtclockrate.Text) > 8000000 Then
                flg = False
                MsgBox("Clockrate value must be between 300 to 8000000", vbOKOnly, "CYDEVEX")
                txtclockrate.Text = ""
                txtclockrate.Focus()
            End If
        End If
        Return flg

    End Function
    ''' <summary>
    ''' Same left-to-right scan as condto_check_aplphanumeric, but without the dot. "64000" gives
    ''' True, "64k" gives False, and empty text gives False, which callers avoid by testing for
    ''' empty text first.
    ''' </summary>
    Private Function condtocheck_numeric(ByVal cmdval As String) As Boolean
        condtocheck_numeric = False
        Dim chleft As String
        Dim ascval As Integer
        Dim tempstr As String
        tempstr = cmdval
        For i = 1 To Len(cmdval)
            chleft = Microsoft.VisualBasic.Left(tempstr, 1)
            ascval = Asc(chleft)
            If ascval >= 48 And ascval <= 57 Then
                condtocheck_numeric = True
            Else
                condtocheck_numeric = False
                Exit For
            End If
            tempstr = Microsoft.VisualBasic.Right(tempstr, Len(tempstr) - 1)
        Next
        Return condtocheck_numeric
    End Function

    ''' <summary>
    ''' The Right arrow moves to the next octet box; the first box has no Left handling.
    ''' </summary>
    Private Sub txtipadd1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Lets digits and control keys such as Backspace through and blocks everything else, so Val in
    ''' TextChanged reads the whole text.
    ''' </summary>
    Private Sub txtipadd1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Acts once the box holds three characters. "192" is in range and moves focus to the next
    ''' octet, while "300" shows the message and clears the box. Clearing fires TextChanged again,
    ''' which then stops at the length test.
    ''' </summary>
    Private Sub txtipadd1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd1.TextChanged

        If Len(txtipadd1.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtipadd1.Text) >= 0 And Val(txtipadd1.Text) <= 255 Then
            txtipadd2.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtipadd1.Text = ""
            txtipadd1.Focus()
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' The Left and Right arrows step to the neighbouring address boxes.
    ''' </summary>
    Private Sub txtipadd2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same digit-only filter as the first address box.
    ''' </summary>
    Private Sub txtipadd2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same three-character range rule; a valid value such as "168" moves focus on to txtipadd3.
    ''' </summary>
    Private Sub txtipadd2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd2.TextChanged

        If Len(txtipadd2.Text) < 3 Then
            Exit Sub
        End If
        If Val(txtipadd2.Text) >= 0 And Val(txtipadd2.Text) <= 255 Then
            txtipadd3.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtipadd2.Text = ""
            txtipadd2.Focus()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The arrows step between the second and fourth address boxes.
    ''' </summary>
    Private Sub txtipadd3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd2.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the third octet.
    ''' </summary>
    Private Sub txtipadd3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid three-digit third octet moves focus to txtipadd4.
    ''' </summary>
    Private Sub txtipadd3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd3.TextChanged

        If Len(txtipadd3.Text) < 3 Then
            Exit Sub
        End If
        If Val(txtipadd3.Text) >= 0 And Val(txtipadd3.Text) <= 255 Then
            txtipadd4.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtipadd3.Text = ""
            txtipadd3.Focus()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The Right arrow from the last address box enters the first mask box, which fires its
    ''' GotFocus handler and may fill in a default mask.
    ''' </summary>
    Private Sub txtipadd4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtipadd3.Focus()

        ElseIf e.KeyCode = Keys.Right Then
            txtsubnetmask1.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Digit-only filter for the last octet.
    ''' </summary>
    Private Sub txtipadd4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid last octet moves focus into txtsubnetmask1, so finishing the address also triggers
    ''' the default-mask proposal.
    ''' </summary>
    Private Sub txtipadd4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd4.TextChanged

        If Len(txtipadd4.Text) < 3 Then
            Exit Sub
        End If
        If Val(txtipadd4.Text) >= 0 And Val(txtipadd4.Text) <= 255 Then
            txtsubnetmask1.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtipadd4.Text = ""
            txtipadd4.Focus()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' A mask can be entered only when every address box is filled. The boxes are checked from
    ''' first to fourth, and the first empty one gets focus back, followed by the message.
    ''' </summary>
    Private Sub txtsubnetmask1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubnetmask1.GotFocus

        Dim subipadd As String
        Dim subnetmaskpart() As String

        If txtipadd1.Text = "" Then
            txtipadd1.Focus()
            MsgBox("invalid ip address,please check", vbOKOnly, "CYDEVEX")
            Exit Sub
        End If

        If txtipadd2.Text = "" Then
            txtipadd2.Focus()
            MsgBox("invalid ip address,please check", vbOKOnly, "CYDEVEX")
            Exit Sub
        End If
        If txtipadd3.Text = "" Then

            txtipadd3.Focus()
            MsgBox("invalid ip address,please check", vbOKOnly, "CYDEVEX")
            Exit Sub
        End If

        If txtipadd4.Text = "" Then
            txtipadd4.Focus()
            MsgBox("invalid ip address,please check", vbOKOnly, "CYDEVEX")
            Exit Sub
        End If
        ' Fills the mask only when all four mask boxes are empty. The first address box holds
        ' digits only, so Split returns its whole text as part 0; a first octet above 223 leaves
        ' the boxes empty.
        If Not txtipadd4.Text = "" And txtsubnetmask1.Text = "" And txtsubnetmask2.Text = "" And txtsubnetmask3.Text = "" And txtsubnetmask4.Text = "" Then
            subipadd = txtipadd1.Text
            subnetmaskpart = Split(subipadd, ".")

            ' Only empty mask boxes are filled, so a typed or loaded mask stays. Example: first
            ' octet 172 gives 255.255.0.0.
            If subnetmaskpart(0) >= 0 And subnetmaskpart(0) <= 127 Then
                ' Each 255 assigned here fires that box's TextChanged, which moves focus on. For a
                ' first octet of 10 focus ends on txtsubnetmask2, for 172 on txtsubnetmask3, and
                ' for 192 on txtsubnetmask4.
                txtsubnetmask1.Text = 255
                txtsubnetmask2.Text = 0
                txtsubnetmask3.Text = 0
                txtsubnetmask4.Text = 0
            ElseIf subnetmaskpart(0) >= 128 And subnetmaskpart(0) <= 191 Then
                txtsubnetmask1.Text = 255
                txtsubnetmask2.Text = 255
                txtsubnetmask3.Text = 0
                txtsubnetmask4.Text = 0
            ElseIf subnetmaskpart(0) >= 192 And subnetmaskpart(0) <= 223 Then
                txtsubnetmask1.Text = 255
                txtsubnetmask2.Text = 255
                txtsubnetmask3.Text = 255
                txtsubnetmask4.Text = 0
            End If



        End If
    End Sub

    ''' <summary>
    ''' The Right arrow moves to the second mask box; Left is not handled in the first box.
    ''' </summary>
    Private Sub txtsubnetmask1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubnetmask2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the first mask octet.
    ''' </summary>
    Private Sub txtsubnetmask1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' A valid three-digit value such as "255" moves focus to txtsubnetmask2, and "256" is cleared
    ''' with a message.
    ''' </summary>
    Private Sub txtsubnetmask1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask1.TextChanged

        If Len(txtsubnetmask1.Text) < 3 Then
            Exit Sub
        End If
        If Val(txtsubnetmask1.Text) >= 0 And Val(txtsubnetmask1.Text) <= 255 Then
            txtsubnetmask2.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtsubnetmask1.Text = ""
            txtsubnetmask1.Focus()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The arrows step between the first and third mask boxes.
    ''' </summary>
    Private Sub txtsubnetmask2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubnetmask3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtsubnetmask1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the second mask octet.
    ''' </summary>
    Private Sub txtsubnetmask2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same range rule; a valid value moves focus to txtsubnetmask3.
    ''' </summary>
    Private Sub txtsubnetmask2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask2.TextChanged

        If Len(txtsubnetmask2.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtsubnetmask2.Text) >= 0 And Val(txtsubnetmask2.Text) <= 255 Then
            txtsubnetmask3.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtsubnetmask2.Text = ""
            txtsubnetmask2.Focus()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The arrows step between the second and fourth mask boxes.
    ''' </summary>
    Private Sub txtsubnetmask3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubnetmask4.Focus()

        ElseIf e.KeyCode = Keys.Left Then
            txtsubnetmask2.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the third mask octet.
    ''' </summary>
    Private Sub txtsubnetmask3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same range rule; a valid value moves focus to txtsubnetmask4.
    ''' </summary>
    Private Sub txtsubnetmask3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask3.TextChanged

        If Len(txtsubnetmask3.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtsubnetmask3.Text) >= 0 And Val(txtsubnetmask3.Text) <= 255 Then
            txtsubnetmask4.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtsubnetmask3.Text = ""
            txtsubnetmask3.Focus()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Only Left is handled, since the last mask box has no box to its right.
    ''' </summary>
    Private Sub txtsubnetmask4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtsubnetmask3.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the last mask octet.
    ''' </summary>
    Private Sub txtsubnetmask4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid last mask octet moves focus to the OK button, ending the address entry.
    ''' </summary>
    Private Sub txtsubnetmask4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask4.TextChanged

        If Len(txtsubnetmask4.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtsubnetmask4.Text) >= 0 And Val(txtsubnetmask4.Text) <= 255 Then
            butok.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtsubnetmask4.Text = ""
            txtsubnetmask4.Focus()
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' The Right arrow moves to the second loopback box.
    ''' </summary>
    Private Sub txtloopback1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopback1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtloopback2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the first loopback octet.
    ''' </summary>
    Private Sub txtloopback1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopback1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same three-character range rule; a valid value moves focus to txtloopback2.
    ''' </summary>
    Private Sub txtloopback1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopback1.TextChanged
        If Len(txtloopback1.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtloopback1.Text) >= 0 And Val(txtloopback1.Text) <= 255 Then
            txtloopback2.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtloopback1.Text = ""
            txtloopback1.Focus()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The arrows step between the first and third loopback boxes.
    ''' </summary>
    Private Sub txtloopback2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopback2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtloopback3.Focus()

        ElseIf e.KeyCode = Keys.Left Then
            txtloopback1.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the second loopback octet.
    ''' </summary>
    Private Sub txtloopback2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopback2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid value moves focus to txtloopback3, and an out-of-range one is cleared.
    ''' </summary>
    Private Sub txtloopback2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopback2.TextChanged
        If Len(txtloopback2.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtloopback2.Text) >= 0 And Val(txtloopback2.Text) <= 255 Then
            txtloopback3.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtloopback2.Text = ""
            txtloopback2.Focus()
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' The arrows step between the second and fourth loopback boxes.
    ''' </summary>
    Private Sub txtloopback3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopback3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtloopback4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtloopback2.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the third loopback octet.
    ''' </summary>
    Private Sub txtloopback3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopback3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid value moves focus to txtloopback4.
    ''' </summary>
    Private Sub txtloopback3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopback3.TextChanged
        If Len(txtloopback3.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtloopback3.Text) >= 0 And Val(txtloopback3.Text) <= 255 Then
            txtloopback4.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtloopback3.Text = ""
            txtloopback3.Focus()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Only Left is handled; the Right arrow does not enter the loopback mask boxes from here.
    ''' </summary>
    Private Sub txtloopback4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopback4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtloopback3.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the last loopback octet.
    ''' </summary>
    Private Sub txtloopback4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopback4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid last loopback octet moves focus to txtloopbacksubmask1, which fires its GotFocus
    ''' handler and may fill in a default mask.
    ''' </summary>
    Private Sub txtloopback4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopback4.TextChanged
        If Len(txtloopback4.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtloopback4.Text) >= 0 And Val(txtloopback4.Text) <= 255 Then
            txtloopbacksubmask1.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtloopback4.Text = ""
            txtloopback4.Focus()

            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The Right arrow moves to the second gateway box.
    ''' </summary>
    Private Sub txtdefgate1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdefgate2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the first gateway octet.
    ''' </summary>
    Private Sub txtdefgate1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same three-character range rule; a valid value moves focus to txtdefgate2.
    ''' </summary>
    Private Sub txtdefgate1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdefgate1.TextChanged
        If Len(txtdefgate1.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtdefgate1.Text) >= 0 And Val(txtdefgate1.Text) <= 255 Then
            txtdefgate2.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtdefgate1.Text = ""
            txtdefgate1.Focus()

            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' The arrows step between the first and third gateway boxes.
    ''' </summary>
    Private Sub txtdefgate2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdefgate3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdefgate1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the second gateway octet.
    ''' </summary>
    Private Sub txtdefgate2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid value moves focus to txtdefgate3.
    ''' </summary>
    Private Sub txtdefgate2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdefgate2.TextChanged
        If Len(txtdefgate2.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtdefgate2.Text) >= 0 And Val(txtdefgate2.Text) <= 255 Then
            txtdefgate3.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtdefgate2.Text = ""
            txtdefgate2.Focus()

            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' The arrows step between the second and fourth gateway boxes.
    ''' </summary>
    Private Sub txtdefgate3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdefgate4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdefgate2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the third gateway octet.
    ''' </summary>
    Private Sub txtdefgate3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid value moves focus to txtdefgate4.
    ''' </summary>
    Private Sub txtdefgate3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdefgate3.TextChanged
        If Len(txtdefgate3.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtdefgate3.Text) >= 0 And Val(txtdefgate3.Text) <= 255 Then
            txtdefgate4.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtdefgate3.Text = ""
            txtdefgate3.Focus()

            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' The Right arrow from the last gateway box goes to txtloopbacksubmask1, whose GotFocus
    ''' handler requires all loopback address boxes to be filled.
    ''' </summary>
    Private Sub txtdefgate4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtdefgate3.Focus()

        ElseIf e.KeyCode = Keys.Right Then
            txtloopbacksubmask1.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Digit-only filter for the last gateway octet.
    ''' </summary>
    Private Sub txtdefgate4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid last gateway octet moves focus to the OK button.
    ''' </summary>
    Private Sub txtdefgate4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdefgate4.TextChanged

        If Len(txtdefgate4.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtdefgate4.Text) >= 0 And Val(txtdefgate4.Text) <= 255 Then
            butok.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtdefgate4.Text = ""
            txtdefgate4.Focus()

            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' The loopback mask can be entered only when every loopback address box is filled. Because the
    ''' Right arrow from txtdefgate4 also lands here, an empty loopback address sends focus back to
    ''' the first empty loopback box with a message.
    ''' </summary>
    Private Sub txtloopbacksubmask1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtloopbacksubmask1.GotFocus

        Dim subipadd As String
        Dim loopbacksubnetmaskpart() As String

        If txtloopback1.Text = "" Then
            txtloopback1.Focus()
            MsgBox("invalid loopback address,please check", vbOKOnly, "CYDEVEX")
            Exit Sub
        End If

        If txtloopback2.Text = "" Then
            txtloopback2.Focus()
            MsgBox("invalid loopback address,please check", vbOKOnly, "CYDEVEX")
            Exit Sub
        End If
        If txtloopback3.Text = "" Then

            txtloopback3.Focus()
            MsgBox("invalid loopback address,please check", vbOKOnly, "CYDEVEX")
            Exit Sub
        End If

        If txtloopback4.Text = "" Then
            txtloopback4.Focus()
            MsgBox("invalid loopback address,please check", vbOKOnly, "CYDEVEX")
            Exit Sub
        End If
        ' Fills only when all four loopback mask boxes are empty; a first loopback octet above 223
        ' leaves them empty.
        If Not txtloopback4.Text = "" And txtloopbacksubmask1.Text = "" And txtloopbacksubmask2.Text = "" And txtloopbacksubmask3.Text = "" And txtloopbacksubmask4.Text = "" Then
            subipadd = txtloopback1.Text
            loopbacksubnetmaskpart = Split(subipadd, ".")

            ' Same classful rule as the interface mask, e.g. 10 gives 255.0.0.0, for empty
            ' loopback mask boxes.
            If loopbacksubnetmaskpart(0) >= 0 And loopbacksubnetmaskpart(0) <= 127 Then
                ' As with the interface mask, each 255 assigned here fires that box's TextChanged
                ' and moves focus along the loopback mask boxes.
                txtloopbacksubmask1.Text = 255
                txtloopbacksubmask2.Text = 0
                txtloopbacksubmask3.Text = 0
                txtloopbacksubmask4.Text = 0


            ElseIf loopbacksubnetmaskpart(0) >= 128 And loopbacksubnetmaskpart(0) <= 191 Then
                txtloopbacksubmask1.Text = 255
                txtloopbacksubmask2.Text = 255
                txtloopbacksubmask3.Text = 0
                txtloopbacksubmask4.Text = 0
            ElseIf loopbacksubnetmaskpart(0) >= 192 And loopbacksubnetmaskpart(0) <= 223 Then
                txtloopbacksubmask1.Text = 255
                txtloopbacksubmask2.Text = 255
                txtloopbacksubmask3.Text = 255
                txtloopbacksubmask4.Text = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' The Right arrow moves to the second loopback mask box.
    ''' </summary>
    Private Sub txtloopbacksubmask1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopbacksubmask1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtloopbacksubmask2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the first loopback mask octet.
    ''' </summary>
    Private Sub txtloopbacksubmask1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopbacksubmask1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same three-character range rule; a valid value moves focus to txtloopbacksubmask2.
    ''' </summary>
    Private Sub txtloopbacksubmask1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopbacksubmask1.TextChanged
        If Len(txtloopbacksubmask1.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtloopbacksubmask1.Text) >= 0 And Val(txtloopbacksubmask1.Text) <= 255 Then
            txtloopbacksubmask2.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtloopbacksubmask1.Text = ""
            txtloopbacksubmask1.Focus()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The arrows step between the first and third loopback mask boxes.
    ''' </summary>
    Private Sub txtloopbacksubmask2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopbacksubmask2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtloopbacksubmask3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtloopbacksubmask1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the second loopback mask octet.
    ''' </summary>
    Private Sub txtloopbacksubmask2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopbacksubmask2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid value moves focus to txtloopbacksubmask3.
    ''' </summary>
    Private Sub txtloopbacksubmask2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopbacksubmask2.TextChanged

        If Len(txtloopbacksubmask2.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtloopbacksubmask2.Text) >= 0 And Val(txtloopbacksubmask2.Text) <= 255 Then
            txtloopbacksubmask3.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtloopbacksubmask2.Text = ""
            txtloopbacksubmask2.Focus()

            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The arrows step between the second and fourth loopback mask boxes.
    ''' </summary>
    Private Sub txtloopbacksubmask3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopbacksubmask3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtloopbacksubmask4.Focus()

        ElseIf e.KeyCode = Keys.Left Then
            txtloopbacksubmask2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the third loopback mask octet.
    ''' </summary>
    Private Sub txtloopbacksubmask3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopbacksubmask3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid value moves focus to txtloopbacksubmask4.
    ''' </summary>
    Private Sub txtloopbacksubmask3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopbacksubmask3.TextChanged

        If Len(txtloopbacksubmask3.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtloopbacksubmask3.Text) >= 0 And Val(txtloopbacksubmask3.Text) <= 255 Then
            txtloopbacksubmask4.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtloopbacksubmask3.Text = ""
            txtloopbacksubmask3.Focus()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Only Left is handled in the last loopback mask box.
    ''' </summary>
    Private Sub txtloopbacksubmask4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtloopbacksubmask4.KeyDown

        If e.KeyCode = Keys.Left Then
            txtloopbacksubmask3.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Digit-only filter for the last loopback mask octet.
    ''' </summary>
    Private Sub txtloopbacksubmask4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloopbacksubmask4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid last loopback mask octet moves focus to the OK button.
    ''' </summary>
    Private Sub txtloopbacksubmask4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloopbacksubmask4.TextChanged
        If Len(txtloopbacksubmask4.Text) < 3 Then
            Exit Sub
        End If

        If Val(txtloopbacksubmask4.Text) >= 0 And Val(txtloopbacksubmask4.Text) <= 255 Then
            butok.Focus()
        Else
            MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
            txtloopbacksubmask4.Text = ""
            txtloopbacksubmask4.Focus()

            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Blocks typed characters, so the status text that butok_Click compares is set by Load or
    ''' picked from the list.
    ''' </summary>
    Private Sub cbointstatus_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbointstatus.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Blocks typing, so the selection made in Load changes only by picking from the list.
    ''' </summary>
    Private Sub cboipadd_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboipadd.KeyPress
        e.Handled = True

    End Sub
End Class
