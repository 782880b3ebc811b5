' Lists one network device's interfaces from an OleDb database and lets the user either start
' configuring an unconfigured interface or edit or summarise a configured one. On load, the
' device's name in deviceused is resolved to its index. That index drives the queries that fill
' the interface grid and build one radio button per unconfigured interface. Both action buttons
' store the chosen interface in interfacetype_wizard, build an "interface ..." command in
' query_rec, call multicmdlevelcheck2, and then open another form. The shared flag blnbutendis
' stays True while an edit form is open; during that time it blocks user closing and keeps the
' Edit and Summary buttons disabled.
Imports System.Data.OleDb
Public Class frminterfacesandconnections
    ''' <summary>
    ''' Radio buttons for the unconfigured interfaces, in creation order. The last slot is always an
    ''' unfilled spare, so UBound equals the number of buttons.
    ''' </summary>
    Dim rdointname() As RadioButton
    ''' <summary>
    ''' Reloads the grid and header label each time the form regains focus, so changes made in
    ''' another form appear. The buttons are re-enabled only after blnbutendis has been cleared.
    ''' </summary>
    Private Sub frminterfacesandconnections_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        display_interfacedetails()
        display_interfacefeatures()
        If blnbutendis = False Then
            butedit.Enabled = True
            butsummary.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' A user close is cancelled while an edit is pending (blnbutendis True); otherwise
    ''' blnisfrunning is cleared. Closes for any other reason pass through untouched.
    ''' </summary>
    Private Sub frminterfacesandconnections_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim blncloseopr As Boolean = e.Cancel
        Dim frmcloserst As CloseReason = e.CloseReason
        If frmcloserst = CloseReason.UserClosing Then
            If blnbutendis = False Then
                blnisfrunning = False
                blncloseopr = False
            Else
                blncloseopr = True
                e.Cancel = blncloseopr
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Without any radio buttons (UBound 0) the selection check is skipped, and
    ''' interfacetype_wizard keeps whatever value it already had.
    ''' </summary>
    Private Sub butcreatenewconn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcreatenewconn.Click
        Dim blnchk As Boolean = False
        If UBound(rdointname) > 0 Then
            ' Stops at UBound - 1 because the last slot is the empty spare.
            For i = 0 To UBound(rdointname) - 1
                If rdointname(i).Checked = True Then
                    interfacetype_wizard = rdointname(i).Tag
                    blnchk = True
                    Exit For
                End If
            Next
            If blnchk = False Then
                MsgBox("Choose the interface type for configuration", , "CYDEVEX")
                Exit Sub
            End If
        End If
        prompt = "(config)#"
        ' A dot marks a subinterface, so the command gets a "point-to-point" suffix and uses the
        ' converted name.
        Dim intvalcondition As Integer = InStr(interfacetype_wizard, ".")
        If intvalcondition > 0 Then
            Dim newinft As String = interfacetype_wizard
            newinft = functocheck_waninterfaces(newinft)
            query_rec = "interface " & newinft & " point-to-point"
        Else
            Dim arysplitstr() As String = Split(interfacetype_wizard, "/")
            If UBound(arysplitstr) > 0 Then
                ' For "WAN SLOT" names, the last character before the first slash is moved in
                ' front of the last character after it. For example, "... WAN SLOT 1/23" becomes
                ' "21/3" and replaces interfacetype_wizard.
                If InStr(UCase(interfacetype_wizard), "WAN SLOT") > 0 Then
                    Dim strsplit1 As String = arysplitstr(0)
                    Dim strintchar As String = Strings.Right(strsplit1, 1)
                    Dim strsplit2 As String = arysplitstr(1)
                    Dim strnumber As String = Strings.Left(strsplit2, Len(strsplit2) - 1)
                    Dim strportnum As String = Strings.Right(strsplit2, 1)
                    Dim newstrintname = strnumber & strintchar & "/" & strportnum
                    interfacetype_wizard = newstrintname
                    query_rec = "interface " & interfacetype_wizard
                Else
                    query_rec = "interface " & interfacetype_wizard
                End If
            Else
                query_rec = "interface " & interfacetype_wizard
            End If
        End If
        multicmdlevelcheck2()
        ' This form is disposed before the wizard opens, so all hand-off data must already be in
        ' the shared variables.
        Me.Dispose()
        Dim frmintcr As New frminterfaceconfwizard
        frmintcr.Show()
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from every interface row of the current device. Stored column 2 is the
    ''' name, 3 the IP, and 10 a boolean link state. The grid's columns are converted name, IP,
    ''' type, a fixed "0", and Up/Down.
    ''' </summary>
    Private Sub display_interfacedetails()
        Dim blnstatusupdown As Boolean
        Dim intdescount As Integer = 0
        dginterfacecon.Rows.Clear()
        Dim intdevindex As Integer = functoret_devindex()
        Dim cmdshow As New OleDbCommand("select * from " & riptbl & " where ref=" & intdevindex, con)
        Dim drshow As OleDbDataReader = cmdshow.ExecuteReader
        While drshow.Read
            dginterfacecon.Rows.Add()
            Dim stintname As String = drshow(2)
            stintname = functocheck_waninterfaces(stintname)
            ' Tag keeps the stored name and Value shows the converted one.
            dginterfacecon.Rows(intdescount).Cells(0).Tag = drshow(2)
            dginterfacecon.Rows(intdescount).Cells(0).Value = stintname
            dginterfacecon.Rows(intdescount).Cells(1).Value = drshow(3)
            blnstatusupdown = drshow(10)
            Dim stclstatus As String
            If blnstatusupdown = True Then
                stclstatus = "Up"
            Else
                stclstatus = "Down"
            End If
            dginterfacecon.Rows(intdescount).Cells(4).Value = stclstatus
            Dim stttype As String = drshow(2)
            ' Checks run in order, so "FastEthernet" and "Ethernet" both map to "Ethernet". A name
            ' matching none of the checks keeps its stored text as the type.
            If InStr(UCase(stttype), "SERIAL") > 0 Then
                stttype = "Serial"
            ElseIf InStr(UCase(stttype), "FASTETHERNET") > 0 Then
                stttype = "Ethernet"
            ElseIf InStr(UCase(stttype), "ETHERNET") > 0 Then
                stttype = "Ethernet"
            ElseIf InStr(UCase(stttype), "VLAN1") > 0 Then
                stttype = "Vlan"
            End If
            dginterfacecon.Rows(intdescount).Cells(2).Value = stttype
            dginterfacecon.Rows(intdescount).Cells(3).Value = "0"

            intdescount = intdescount + 1
        End While
        drshow.Close()
    End Sub
    ''' <summary>
    ''' Looks up the row whose dev_name equals deviceused and returns its first column. It returns 0
    ''' when no row matches, and a Nothing device name is sent as an empty string.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim intdevid As Integer
        Dim cmddevindex As New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmddevindex.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim drdevindex As OleDbDataReader = cmddevindex.ExecuteReader
        If drdevindex.HasRows Then
            drdevindex.Read()
            intdevid = drdevindex(0)
        End If
        drdevindex.Close()
        Return intdevid
    End Function
    Private Sub frminterfacesandconnections_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' One empty slot must exist before checkfor_device_interfaceconfigured writes index 0.
        ReDim rdointname(0)
        strcmddeldet = ""
        ' Mode 2 disables creation and editing. checkfor_device_interfaceconfigured then builds no
        ' radio buttons.
        If dev_used_ind = 2 Then
            butcreatenewconn.Enabled = False
            tabpagecreateconn.Enabled = False
            tabpageeditinterface.Enabled = False
        End If
        checkfor_device_interfaceconfigured()
        procto_loadnetdgm()
        display_interfacedetails()
    End Sub
    Private Sub procto_loadnetdgm()
        Dim intslashpos As Integer
        Dim strnetdgm As String = ""
        intslashpos = InStrRev(ndgmpath, ".")
        ' Loads the device diagram image straight from the path in ndgmpath.
        picrouterdgm.Load(ndgmpath)
    End Sub
    Private Sub checkfor_device_interfaceconfigured()
        Dim strint As String = ""
        Dim intdevid As Integer
        Dim intcount As Integer = 0
        If dev_used_ind <> 2 Then
            intdevid = functoret_devindex()
            Dim cmdint As New OleDbCommand("select * from " & riptbl & " where ref=" & intdevid, con)
            Dim drint As OleDbDataReader = cmdint.ExecuteReader
            While drint.Read
                strint = drint(3)
                ' An IP value of "UA", "NA" or empty counts as unconfigured, so only those
                ' interfaces are offered for a new connection.
                If strint = "UA" Or strint = "NA" Or strint = "" Then
                    rdointname(intcount) = New RadioButton
                    Dim newstrint As String = drint(2)
                    newstrint = functocheck_waninterfaces(newstrint)
                    rdointname(intcount).Tag = drint(2)
                    rdointname(intcount).Text = newstrint
                    rdointname(intcount).AutoSize = True
                    rdointname(intcount).Visible = True
                    grpcreateconn.Controls.Add(rdointname(intcount))
                    If intcount = 0 Then
                        ' The first button sits at (17, 48). Each later one shares the previous
                        ' button's Left and sits 10 pixels below its bottom edge.
                        rdointname(intcount).Location = New Point(17, 48)
                    Else
                        rdointname(intcount).Left = rdointname(intcount - 1).Left
                        rdointname(intcount).Top = rdointname(intcount - 1).Top + rdointname(intcount - 1).Height + 10
                    End If
                    ' The array grows after each add, so it always keeps one spare slot for the
                    ' next match.
                    ReDim Preserve rdointname(UBound(rdointname) + 1)
                    intcount = intcount + 1
                End If
            End While
            drint.Close()
            If UBound(rdointname) > 0 Then
                grpcreateconn.Enabled = True
                ' Moves the create button 10 pixels below the last radio button. This is reached
                ' only when at least one button exists, so intcount - 1 is valid.
                butcreatenewconn.Top = rdointname(intcount - 1).Top + rdointname(intcount - 1).Height + 10
            Else
                grpcreateconn.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the first grid row's interface name in the header label. The mask is looked up from
    ''' that row's IP but is not displayed.
    ''' </summary>
    Private Sub display_interfacefeatures()
        If dginterfacecon.Rows.Count = 0 Then
            Exit Sub
        End If
        Dim strdevintname As String = dginterfacecon.Rows(0).Cells(0).Value
        Dim strdevipadd As String = dginterfacecon.Rows(0).Cells(1).Value
        Dim strdevmaskadd As String = fetchmaskaddfor_givenip(strdevipadd)
        lblinterfacename.Text = strdevintname
    End Sub
    Private Sub butedit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butedit.Click
        If dginterfacecon.Rows.Count = 0 Then
            MsgBox("Interface lis not found", , "CYDEVEX")
            Exit Sub
        End If
        Dim introwselect As Integer = -1
        For i = 0 To dginterfacecon.Rows.Count - 1
            If dginterfacecon.Rows(i).Selected Then
                introwselect = i
                Exit For
            End If
        Next
        If introwselect = -1 Then
            MsgBox("Please select a row for edit an interface", , "CYDEVEX")
            Exit Sub
        End If
        ' Edit uses the converted display name in cell 0, not the stored name in its Tag. Dotted
        ' names get the point-to-point suffix without any further conversion.
        Dim strdevfindinterface As String = dginterfacecon.Rows(introwselect).Cells(0).Value
        interfacetype_wizard = strdevfindinterface
        prompt = "(config)#"
        Dim intdotinterface As Integer = InStr(strdevfindinterface, ".")
        If intdotinterface > 0 Then
            query_rec = "interface " & strdevfindinterface & " point-to-point"
        Else
            Dim arysplitstr() As String = Split(strdevfindinterface, "/")
            If UBound(arysplitstr) > 0 Then
                If InStr(UCase(strdevfindinterface), "WAN SLOT") > 0 Then
                    Dim strsplit1 As String = arysplitstr(0)
                    Dim strintchar As String = Strings.Right(strsplit1, 1)
                    Dim strsplit2 As String = arysplitstr(1)
                    Dim strnumber As String = Strings.Left(strsplit2, Len(strsplit2) - 1)
                    Dim strportnum As String = Strings.Right(strsplit2, 1)
                    Dim newstrintname = strnumber & strintchar & "/" & strportnum
                    strdevfindinterface = newstrintname
                    query_rec = "interface " & strdevfindinterface
                Else
                    query_rec = "interface " & strdevfindinterface
                End If
            Else
                query_rec = "interface " & strdevfindinterface
            End If
        End If
        multicmdlevelcheck2()
        Dim strdevfindipadd As String = dginterfacecon.Rows(introwselect).Cells(1).Value
        Dim strdevipadd As String = fetchmaskaddfor_givenip(strdevfindipadd)
        ' Sets the pending-edit flag and disables both buttons until the Activated handler sees
        ' the flag cleared.
        blnbutendis = True
        butedit.Enabled = False
        butsummary.Enabled = False
        ' The edit form receives the row's IP and the mask looked up for that IP.
        Dim frmattrb As New frminterfacefeatureedit(strdevfindipadd, strdevipadd)
        frmattrb.Show()
    End Sub
    ''' <summary>
    ''' Returns the mask of the current device's interface whose ip equals the argument, or an empty
    ''' string when none matches.
    ''' </summary>
    Private Function fetchmaskaddfor_givenip(ByVal devipadd As String) As String
        Dim strmask As String = ""
        Dim intdevid As Integer = functoret_devindex()
        Dim cmdattr As New OleDbCommand("select mask from " & riptbl & " where ref=" & intdevid & " and ip=?", con)
        cmdattr.Parameters.AddWithValue("?", If(devipadd, ""))
        Dim drattr As OleDbDataReader = cmdattr.ExecuteReader
        If drattr.HasRows Then
            drattr.Read()
            strmask = drattr(0)
        End If
        drattr.Close()
        Return strmask
    End Function
    ''' <summary>
    ''' Joins int_device to int_det on int_index = ref for the current device and the given stored
    ''' interface name. It returns column 11 of the first joined row, or an empty string when there
    ''' is no match.
    ''' </summary>
    Private Function fetchencapfor_interface(ByVal devintname As String) As String
        Dim strdevencap As String = ""
        Dim cmdint As New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name=?", con)
        cmdint.Parameters.AddWithValue("?", If(deviceused, ""))
        cmdint.Parameters.AddWithValue("?", If(devintname, ""))
        Dim drint As OleDbDataReader = cmdint.ExecuteReader
        If drint.HasRows Then
            drint.Read()
            strdevencap = drint(11)
        End If
        drint.Close()
        Return strdevencap
    End Function
    Private Sub dginterfacecon_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dginterfacecon.CellClick

    End Sub
    Private Sub butsummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butsummary.Click
        If dginterfacecon.Rows.Count = 0 Then
            MsgBox("Interface lis not found", , "CYDEVEX")
            Exit Sub
        End If
        Dim introwselect As Integer = -1
        For i = 0 To dginterfacecon.Rows.Count - 1
            If dginterfacecon.Rows(i).Selected Then
                introwselect = i
                Exit For
            End If
        Next
        If introwselect = -1 Then
            MsgBox("Please select a row to view the summary", , "CYDEVEX")
            Exit Sub
        End If
        Dim strdevfindinterface As String = dginterfacecon.Rows(introwselect).Cells(0).Value
        Dim strdevfipadd As String = dginterfacecon.Rows(introwselect).Cells(1).Value
        Dim streststat As String = dginterfacecon.Rows(introwselect).Cells(4).Value
        ' The status label changes only for "Up" or "Down"; any other value leaves it as it was.
        If UCase(streststat) = "UP" Then
            lblintup.Visible = True
            lblintup.Text = "Up"
        ElseIf UCase(streststat) = "DOWN" Then
            lblintup.Visible = True
            lblintup.Text = "Down"
        End If
        Dim strdevsubnetmask As String = fetchmaskaddfor_givenip(strdevfipadd)
        lblipaddsubnetmaskvalue.Text = strdevfipadd & "/" & strdevsubnetmask
        ' Passes the stored name from the Tag, because int_det keeps unconverted interface names.
        lblencapvalue.Text = fetchencapfor_interface(dginterfacecon.Rows(introwselect).Cells(0).Tag)
        lblinterfacename.Text = strdevfindinterface
    End Sub
End Class
