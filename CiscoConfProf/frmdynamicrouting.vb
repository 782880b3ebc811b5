''' <summary>
''' Shows a four-row grid of routing protocols (RIP, EIGRP, OSPF, BGP) for the device named by
''' deviceused. Each protocol is marked Disabled unless it matches strprotsel and the database holds
''' networks for it; that protocol then moves to the top row with its network list. Load builds the
''' grid, and Activated rebuilds it each time the form is activated. Edit takes the protocol name
''' from the selected row, sets blnbutendis, disables both buttons and opens frmeditdynamicrouting.
''' While that flag is True, Activated leaves the buttons off and a user close is cancelled.
''' </summary>
Public Class frmdynamicrouting
    ''' <summary>
    ''' Protocol name taken from the last edited row. It persists across Load calls and decides
    ''' which protocol, if any, gets the detailed top row. It starts empty, so the first Load falls
    ''' into the final Else and shows all four protocols as Disabled.
    ''' </summary>
    Dim strprotsel As String = ""
    Private Sub buteditdynamic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buteditdynamic.Click
        Dim i As Integer
        Dim selrow As Integer
        Dim varstring() As String
        Dim prots As String
        ' The grid is normally filled with four rows by Load, so an empty grid means Load has not
        ' yet populated it.
        If (dgdynamicrouting.Rows.Count = 0) Then
            MsgBox("Interface lis not found", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If
        ' The -1 sentinel marks "nothing selected". The loop exits on the first selected row, so
        ' with several rows selected the lowest index is edited.
        selrow = -1
        For i = 0 To dgdynamicrouting.Rows.Count - 1 Step 1
            If (dgdynamicrouting.Rows(i).Selected = True) Then
                selrow = i
                Exit For
            End If
        Next
        If (selrow = -1) Then
            MsgBox("Please select a row for edit routing", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If
        ' Reset first so a failed read cannot leave the previous protocol name in place.
        strprotsel = ""
        strprotsel = dgdynamicrouting.Rows(selrow).Cells(0).Value
        ' An enabled row's first cell is multi-line, e.g. "RIP" CrLf "RIP Version" CrLf "Network"
        ' CrLf "Passive Interface". Splitting on CrLf and keeping element 0 gives "RIP". A
        ' single-line cell such as "EIGRP" splits into one element (UBound 0), so the value is
        ' kept as read, without trimming.
        varstring = Split(strprotsel, vbCrLf)
        If (UBound(varstring) > 0) Then
            strprotsel = varstring(0)
            strprotsel = Trim(strprotsel)
        End If

        ' The flag is raised before the edit form opens. Activated then keeps the buttons
        ' disabled, and FormClosing cancels user closes until the flag is cleared.
        blnbutendis = True
        buteditdynamic.Enabled = False
        butclose.Enabled = False
        ' The selected protocol name goes to the edit form through its constructor. Show is
        ' modeless, so this handler returns at once and both forms stay open together.
        Dim fredit As New frmeditdynamicrouting(strprotsel)
        fredit.Show()
    End Sub

    Private Sub frmdynamicrouting_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' The buttons come back only once blnbutendis is False. The grid is rebuilt below in
        ' either case.
        If (blnbutendis = False) Then
            buteditdynamic.Enabled = True
            butclose.Enabled = True
        End If

        ' The grid is rebuilt as Load builds it, with all four protocols.
        frmdynamicrouting_Load(sender, e)

    End Sub
    ''' <summary>
    ''' Builds a CrLf-terminated list of network numbers from the device's RIP rows. The address and
    ''' mask are read by position from columns 3 and 4. It returns an empty string when there are no
    ''' rows, and Load then shows RIP as Disabled.
    ''' </summary>
    Private Function fetch_ripprotocolsdet() As String
        Dim cmd As OleDb.OleDbCommand
        Dim devindex, i As Integer
        Dim ripstr As String = ""
        Dim dr As OleDb.OleDbDataReader
        Dim networkstr, lastnet, ss As String
        lastnet = ""
        ' The device key comes from functoret_devindex. It is 0 when the device name has no match,
        ' so the query then filters on ref=0.
        devindex = functoret_devindex()
        cmd = New OleDb.OleDbCommand("select * from " & riptbl & " where ref=" & devindex & " and nw_protocol='r'", con)
        dr = cmd.ExecuteReader
        While (dr.Read)
            networkstr = functoret_netnum(dr.Item(3), dr.Item(4))
            If (networkstr <> lastnet) Then
                ripstr = ripstr & networkstr & vbCrLf
            End If
            lastnet = networkstr

        End While
        dr.Close()
        fetch_ripprotocolsdet = ripstr

    End Function
    ''' <summary>
    ''' Computes a network number by ANDing each dotted octet of the address with the matching mask
    ''' octet. The address must split into exactly four parts, otherwise an empty string is
    ''' returned. The mask needs at least four parts, and every part must convert with CLng.
    ''' </summary>
    Private Function functoret_netnum(ByVal stripadd As String, ByVal strmaskadd As String) As String
        Dim varstr() As String
        Dim varstr2() As String
        Dim netnum As String = ""
        Dim flen(3) As String
        Dim i As Integer
        varstr = Split(stripadd, ".")
        varstr2 = Split(strmaskadd, ".")
        If (UBound(varstr) = 3) Then
            For i = 0 To UBound(varstr)
                flen(i) = CLng(varstr(i)) And CLng(varstr2(i))
            Next
            netnum = flen(0) & "." & flen(1) & "." & flen(2) & "." & flen(3)
        End If
        functoret_netnum = netnum
    End Function
    ''' <summary>
    ''' Looks up the device row whose dev_name equals deviceused and returns its first column as the
    ''' key used by the four fetch functions. OleDb binds the ? placeholder by position, so the
    ''' parameter name has no effect.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim devindex As Integer
        Dim dr As OleDb.OleDbDataReader
        cmd = New OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("dev_name", deviceused)

        dr = cmd.ExecuteReader
        ' With no matching row, devindex keeps its default of 0, and that value is returned.
        If dr.HasRows Then
            dr.Read()
            devindex = dr.Item(0)
        End If
        dr.Close()
        functoret_devindex = devindex
    End Function
    ''' <summary>
    ''' Does the same as the RIP fetch but reads the named ip and mask columns of the device's EIGRP
    ''' rows (nw_protocol 'e'). Adjacent duplicate networks are dropped in the same way.
    ''' </summary>
    Private Function fetch_networklist_foreigrp() As String
        Dim cmd As OleDb.OleDbCommand
        Dim devindex, i As Integer
        Dim ripstr As String = ""
        Dim dr As OleDb.OleDbDataReader
        Dim networkstr, lastnet, ss As String
        lastnet = ""
        devindex = functoret_devindex()
        cmd = New OleDb.OleDbCommand("select ip,mask from " & eiiptbl & " where ref=" & devindex & " and nw_protocol='e'", con)
        dr = cmd.ExecuteReader
        While (dr.Read)
            networkstr = functoret_netnum(dr.Item(0), dr.Item(1))
            If (networkstr <> lastnet) Then
                ripstr = ripstr & networkstr & vbCrLf
            End If
            lastnet = networkstr
        End While
        dr.Close()
        fetch_networklist_foreigrp = ripstr
    End Function
    ''' <summary>
    ''' Does the same for OSPF rows (nw_protocol 'o') in osiptbl. The result is empty when none
    ''' exist.
    ''' </summary>
    Private Function fetch_networklist_forospf() As String
        Dim cmd As OleDb.OleDbCommand
        Dim devindex, i As Integer
        Dim dr As OleDb.OleDbDataReader
        Dim networkstr, lastnet, ripstr As String
        ripstr = ""
        lastnet = ""
        devindex = functoret_devindex()
        cmd = New OleDb.OleDbCommand("select ip,mask from " & osiptbl & " where ref=" & devindex & " and nw_protocol='o'", con)
        dr = cmd.ExecuteReader
        While (dr.Read)
            networkstr = functoret_netnum(dr.Item(0), dr.Item(1))
            If (networkstr <> lastnet) Then
                ripstr = ripstr & networkstr & vbCrLf
            End If
            lastnet = networkstr
        End While
        dr.Close()
        fetch_networklist_forospf = ripstr
    End Function
    ''' <summary>
    ''' Does the same for BGP rows (nw_protocol 'b'), whose address and mask columns are named
    ''' ip_add and mask_add.
    ''' </summary>
    Private Function fetch_networklist_forbgp() As String
        Dim cmd As OleDb.OleDbCommand
        Dim devindex As Integer
        Dim dr As OleDb.OleDbDataReader
        Dim networkstr, lastnet, ripstr As String
        ripstr = ""
        lastnet = ""
        devindex = functoret_devindex()
        cmd = New OleDb.OleDbCommand("select ip_add,mask_add from " & bgpiptbl & " where ref=" & devindex & " and nw_protocol='b'", con)
        dr = cmd.ExecuteReader
        While (dr.Read)
            networkstr = functoret_netnum(dr.Item(0), dr.Item(1))
            If (networkstr <> lastnet) Then
                ripstr = ripstr & networkstr & vbCrLf
            End If
            lastnet = networkstr
        End While
        dr.Close()
        fetch_networklist_forbgp = ripstr
    End Function

    ''' <summary>
    ''' Only user-initiated closes are handled; any other close reason passes through without being
    ''' cancelled. The local cancel value is written back to e.Cancel only in the blocking branch.
    ''' </summary>
    Private Sub frmdynamicrouting_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim cancel As Boolean = e.Cancel
        Dim Reason As CloseReason = e.CloseReason

        Select Case Reason

            Case CloseReason.UserClosing

                ' When no edit is in progress, blnisfrunning is cleared and the close goes ahead.
                If (blnbutendis = False) Then
                    blnisfrunning = False
                    cancel = False
                Else
                    cancel = True
                    e.Cancel = cancel
                    Exit Sub
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Every branch clears the grid and adds exactly four rows. The matching protocol gets a
    ''' detailed first row only when its network list is non-empty. The string comparisons on
    ''' strprotsel are exact and case-sensitive.
    ''' </summary>
    Private Sub frmdynamicrouting_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim ripsumm As String
        Dim finstring() As String
        If (strprotsel = "RIP") Then
            ripsumm = fetch_ripprotocolsdet()
            ' An empty network list means nothing is stored for this protocol, so the standard
            ' all-Disabled layout is used instead.
            If (ripsumm <> "") Then
                dgdynamicrouting.Rows.Clear()
                dgdynamicrouting.Rows.Add()
                ' Cell 0 holds the labels and cell 1 holds the values, one per CrLf-separated
                ' line. The values are "Enabled", versno, the network list and "None".
                dgdynamicrouting.Rows(0).Cells(0).Value = "RIP" & vbCrLf & "RIP Version" & vbCrLf & "Network" & vbCrLf & "Passive Interface"
                dgdynamicrouting.Rows(0).Cells(1).Value = "Enabled" & vbCrLf & versno & vbCrLf & ripsumm & vbCrLf & "None"
                ' The row height is set back to the template height after the multi-line text is
                ' assigned.
                dgdynamicrouting.Rows(0).Height = dgdynamicrouting.RowTemplate.Height
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(1).Cells(0).Value = "EIGRP"
                dgdynamicrouting.Rows(1).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(2).Cells(0).Value = "OSPF"
                dgdynamicrouting.Rows(2).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(3).Cells(0).Value = "BGP"
                dgdynamicrouting.Rows(3).Cells(1).Value = "Disabled"
            Else
                dgdynamicrouting.Rows.Clear()
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(0).Cells(0).Value = "RIP"
                dgdynamicrouting.Rows(0).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(1).Cells(0).Value = "EIGRP"
                dgdynamicrouting.Rows(1).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(2).Cells(0).Value = "OSPF"
                dgdynamicrouting.Rows(2).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(3).Cells(0).Value = "BGP"
                dgdynamicrouting.Rows(3).Cells(1).Value = "Disabled"

            End If
        ElseIf (strprotsel = "EIGRP") Then
            ripsumm = fetch_networklist_foreigrp()
            If (ripsumm <> "") Then
                dgdynamicrouting.Rows.Clear()
                dgdynamicrouting.Rows.Add()
                ' Same layout as the RIP row. The remaining three protocols follow in the fixed
                ' order RIP, OSPF, BGP.
                dgdynamicrouting.Rows(0).Cells(0).Value = "EIGRP" & vbCrLf & "Autonomous Sys Number" & vbCrLf & "Network" & vbCrLf & "Passive Interface"
                dgdynamicrouting.Rows(0).Cells(1).Value = "Enabled" & vbCrLf & versno & vbCrLf & ripsumm & vbCrLf & "None"
                dgdynamicrouting.Rows(0).Height = dgdynamicrouting.RowTemplate.Height
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(1).Cells(0).Value = "RIP"
                dgdynamicrouting.Rows(1).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(2).Cells(0).Value = "OSPF"
                dgdynamicrouting.Rows(2).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(3).Cells(0).Value = "BGP"
                dgdynamicrouting.Rows(3).Cells(1).Value = "Disabled"
            Else
                dgdynamicrouting.Rows.Clear()
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(0).Cells(0).Value = "RIP"
                dgdynamicrouting.Rows(0).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(1).Cells(0).Value = "EIGRP"
                dgdynamicrouting.Rows(1).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(2).Cells(0).Value = "OSPF"
                dgdynamicrouting.Rows(2).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(3).Cells(0).Value = "BGP"
                dgdynamicrouting.Rows(3).Cells(1).Value = "Disabled"

            End If
        ElseIf (strprotsel = "OSPF") Then
            ripsumm = fetch_networklist_forospf()
            If (ripsumm <> "") Then
                dgdynamicrouting.Rows.Clear()
                dgdynamicrouting.Rows.Add()
                ' For OSPF, the other rows follow in the order RIP, EIGRP, BGP.
                dgdynamicrouting.Rows(0).Cells(0).Value = "OSPF" & vbCrLf & "Process ID" & vbCrLf & "Network" & vbCrLf & "Passive Interface"
                dgdynamicrouting.Rows(0).Cells(1).Value = "Enabled" & vbCrLf & versno & vbCrLf & ripsumm & vbCrLf & "None"
                dgdynamicrouting.Rows(0).Height = dgdynamicrouting.RowTemplate.Height
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(1).Cells(0).Value = "RIP"
                dgdynamicrouting.Rows(1).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(2).Cells(0).Value = "EIGRP"
                dgdynamicrouting.Rows(2).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(3).Cells(0).Value = "BGP"
                dgdynamicrouting.Rows(3).Cells(1).Value = "Disabled"
            Else
                dgdynamicrouting.Rows.Clear()
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(0).Cells(0).Value = "RIP"
                dgdynamicrouting.Rows(0).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(1).Cells(0).Value = "EIGRP"
                dgdynamicrouting.Rows(1).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(2).Cells(0).Value = "OSPF"
                dgdynamicrouting.Rows(2).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(3).Cells(0).Value = "BGP"
                dgdynamicrouting.Rows(3).Cells(1).Value = "Disabled"
            End If
        ElseIf (strprotsel = "BGP") Then
            ripsumm = fetch_networklist_forbgp()
            If (ripsumm <> "") Then
                dgdynamicrouting.Rows.Clear()
                dgdynamicrouting.Rows.Add()
                ' For BGP, the other rows follow in the order RIP, EIGRP, OSPF.
                dgdynamicrouting.Rows(0).Cells(0).Value = "BGP" & vbCrLf & "Autonomous Sys Number" & vbCrLf & "Network" & vbCrLf & "Passive Interface"
                dgdynamicrouting.Rows(0).Cells(1).Value = "Enabled" & vbCrLf & versno & vbCrLf & ripsumm & vbCrLf & "None"
                dgdynamicrouting.Rows(0).Height = dgdynamicrouting.RowTemplate.Height
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(1).Cells(0).Value = "RIP"
                dgdynamicrouting.Rows(1).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(2).Cells(0).Value = "EIGRP"
                dgdynamicrouting.Rows(2).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(3).Cells(0).Value = "OSPF"
                dgdynamicrouting.Rows(3).Cells(1).Value = "Disabled"
            Else
                dgdynamicrouting.Rows.Clear()
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(0).Cells(0).Value = "RIP"
                dgdynamicrouting.Rows(0).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(1).Cells(0).Value = "EIGRP"
                dgdynamicrouting.Rows(1).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(2).Cells(0).Value = "OSPF"
                dgdynamicrouting.Rows(2).Cells(1).Value = "Disabled"
                dgdynamicrouting.Rows.Add()
                dgdynamicrouting.Rows(3).Cells(0).Value = "BGP"
                dgdynamicrouting.Rows(3).Cells(1).Value = "Disabled"

            End If
        Else
            dgdynamicrouting.Rows.Clear()
            dgdynamicrouting.Rows.Add()
            dgdynamicrouting.Rows(0).Cells(0).Value = "RIP"
            dgdynamicrouting.Rows(0).Cells(1).Value = "Disabled"
            dgdynamicrouting.Rows.Add()
            dgdynamicrouting.Rows(1).Cells(0).Value = "EIGRP"
            dgdynamicrouting.Rows(1).Cells(1).Value = "Disabled"
            dgdynamicrouting.Rows.Add()
            dgdynamicrouting.Rows(2).Cells(0).Value = "OSPF"
            dgdynamicrouting.Rows(2).Cells(1).Value = "Disabled"
            dgdynamicrouting.Rows.Add()
            dgdynamicrouting.Rows(3).Cells(0).Value = "BGP"
            dgdynamicrouting.Rows(3).Cells(1).Value = "Disabled"
        End If
    End Sub

    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        ' Closing goes through FormClosing, which cancels the close while blnbutendis is True.
        Me.Close()

    End Sub
End Class
