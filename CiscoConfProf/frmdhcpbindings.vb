' Lets the user pick an interface of the current device, configure it to take its address by DHCP,
' show the resulting binding and grade the lab attempt. Load fills the combo from the ip table
' rows for the device's ref key. The button turns the chosen text into an interface command in the
' shared query_rec and prompt, runs each command through multicmdlevelcheck2, fills the grid and
' then checks the choice against the stored correct answers. Every query first looks up the device
' row for deviceused to get valref, and the shared connection con carries every command.
Imports System.Data.OleDb

Public Class frmdhcpbindings

    Private Sub butobt_Click(sender As System.Object, e As System.EventArgs) Handles butobt.Click
        Dim valref As Integer
        Dim cmd As OleDbCommand
        ' Column 0 of the device row for deviceused becomes valref, the ref key into the ip and
        ' DHCP tables; if no row matches, valref stays 0 and the later lookups find nothing.
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        Dim rs As OleDbDataReader
        rs = cmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            valref = rs.Item(0)
        End If
        rs.Close()

        If cbointerfacetype.Text = "" Then
            MsgBox("Select the interface type for which you want to assign the ip address ", MsgBoxStyle.OkOnly, "CYDEVEX")
            cbointerfacetype.Focus()
            Exit Sub
        End If
        Dim tmpval As String

        tmpval = cbointerfacetype.Text
        Dim intpos As Long
        Dim temporarystring_arr() As String
        prompt = "(config)#"
        ' A dot marks a subinterface, so point-to-point is appended; for example "Serial0/0.1"
        ' gives "interface Serial0/0.1 point-to-point".
        intpos = InStr(tmpval, ".")
        If intpos > 0 Then
            query_rec = "interface " & tmpval & " point-to-point"
        Else
            temporarystring_arr = Split(tmpval, "/")
            Dim firstpart_str As String
            Dim secondpart_str As String
            Dim SlotNumber As String
            Dim CardType As String
            Dim PortNumber As String
            If UBound(temporarystring_arr) > 0 Then
                ' WAN slot text is rebuilt from its last characters, so "WAN Slot 1/Serial0"
                ' splits into "WAN Slot 1" and "Serial0", giving slot "1", card "Serial" and port
                ' "0", and the result is "Serial1/0". Only one digit is taken for the slot and the
                ' port.
                If InStr(UCase(tmpval), "WAN SLOT") > 0 Then
                    firstpart_str = temporarystring_arr(0)
                    SlotNumber = Microsoft.VisualBasic.Right(firstpart_str, 1)
                    secondpart_str = temporarystring_arr(1)
                    CardType = Microsoft.VisualBasic.Left(secondpart_str, Microsoft.VisualBasic.Len(secondpart_str) - 1)
                    PortNumber = Microsoft.VisualBasic.Right(secondpart_str, 1)
                    Dim strabc_wan As String
                    strabc_wan = CardType & SlotNumber & "/" & PortNumber
                    tmpval = strabc_wan
                    query_rec = "interface " & tmpval

                Else
                    query_rec = "interface " & tmpval

                End If
            Else
                query_rec = "interface " & tmpval

            End If
        End If


        ' multicmdlevelcheck2 reads prompt and query_rec, so both must be set before each call
        ' below.
        multicmdlevelcheck2()

        ' The lookup filters on the shared interface_type, not the combo text. A non-'UA' address
        ' already stored for that interface sends "no ip address" before the DHCP command.
        cmd = New OleDbCommand("select ip from " & riptbl & " where ref=" & valref & " and int_name=? and ip<>'UA'", con)
        cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))

        rs = cmd.ExecuteReader()
        If rs.HasRows Then
            prompt = "(config-if)#"
            query_rec = "no ip address"
            multicmdlevelcheck2()
        End If
        rs.Close()
        prompt = "(config-if)#"
        query_rec = "ip address dhcp"
        multicmdlevelcheck2()
        ' Any response other than "nill" or empty is shown, and the method stops before filling
        ' the grid or grading.
        If response <> "nill" And response <> "" Then
            MsgBox(response)
            Exit Sub
        End If
        fillthegrdid_clientipaddress()
        ' tmpval holds the rewritten text for WAN slot entries, so the stored correct answers are
        ' compared against that form.
        checkforuserans(tmpval)
    End Sub
    Private Sub checkforuserans(ByVal tmpuservalue As String)
        ' The flag is cleared on each attempt and becomes True only in update_labanswerstable.
        gblnlabsuccess = False
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        cmd = New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        rs = cmd.ExecuteReader
        Dim devname_str As String
        Dim interfaces As String
        Dim corans As String
        Dim status As String
        Dim tmpcmd As OleDbCommand

        ' Columns 1, 2, 3 and 5 are read, but only corans decides the match, and case is ignored.
        ' Each matching row has its userans set, and the answers are then recounted, so success
        ' can be reached partway through the loop.
        While rs.Read
            devname_str = rs.Item(1)
            interfaces = rs.Item(2)
            corans = rs.Item(3)
            status = rs.Item(5)
            If devname_str = deviceused Then
                If UCase(tmpuservalue) = UCase(corans) Then
                    tmpcmd = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    tmpcmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
                    tmpcmd.Parameters.AddWithValue("@corans", If(corans, ""))
                    tmpcmd.ExecuteNonQuery()
                    If checkfor_corans() = True Then
                        update_labanswerstable()
                    End If
                End If
            End If
        End While
        rs.Close()
    End Sub
    ''' <summary>
    ''' If no Lab_GUIAnswers row exists, status keeps its default False, so gblnlabsuccess is still
    ''' set and the update matches no rows.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim status As Boolean
        cmd = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        rs = cmd.ExecuteReader
        If rs.HasRows Then
            rs.Read()
            status = rs.Item(0)
        End If
        rs.Close()
        If status = False Then
            gblnlabsuccess = True
            cmd = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Compares the total number of correct-answer rows for this lab and device with the number
    ''' already marked answered; for example, 3 and 3 give True and 3 and 2 give False. With no
    ''' rows, both counts are 0 and the result is True.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        cmd = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        rs = cmd.ExecuteReader
        Dim totalcnt As Integer
        Dim userans_cnt As Integer
        rs.Read()
        totalcnt = rs.Item(0)
        rs.Close()
        cmd = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        rs = cmd.ExecuteReader()
        rs.Read()
        userans_cnt = rs.Item(0)
        rs.Close()
        If totalcnt = userans_cnt Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
    ''' <summary>
    ''' Adds one grid row from the first matching dhcp_info_tbl record, so repeated clicks append
    ''' further rows rather than replacing them. The host name comes from fetchhostname with the
    ''' same valref.
    ''' </summary>
    Private Sub fillthegrdid_clientipaddress()
        Dim valref As Integer
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        Dim rs As OleDbDataReader
        rs = cmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            valref = rs.Item(0)
        End If
        rs.Close()

        cmd = New OleDbCommand("select * from dhcp_info_tbl where ref=" & valref & " and int_name=? and ip_add<>'UA'", con)
        cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        rs = cmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            ' The values are written to the newly added row. Column 14 of dhcp_info_tbl fills the IP Address
            ' cell and column 13 fills the Mac Address cell.
            Dim rowidx As Integer = dgclientip.Rows.Add()
            Dim hostname As String
            hostname = fetchhostname(valref)
            dgclientip.Rows(rowidx).Cells(0).Value = hostname
            dgclientip.Rows(rowidx).Cells(1).Value = rs.Item(14)
            dgclientip.Rows(rowidx).Cells(2).Value = rs.Item(13)
        End If
        rs.Close()
    End Sub
    Private Sub fill_interfacetypecombo()
        Dim valref As Integer
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim all_interfaces As String = ""
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rs = cmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            valref = rs.Item(0)
        End If
        rs.Close()
        cbointerfacetype.Items.Clear()
        ' The items are cleared first so reloading does not duplicate entries. All ip-table rows
        ' for the device are listed, including those whose ip is 'UA'.
        cmd = New OleDbCommand("select * from " & riptbl & " where ref=" & valref, con)
        rs = cmd.ExecuteReader()
        While rs.Read()
            ' Column 2 holds the interface name, which functocheck_waninterfaces transforms before
            ' display. butobt_Click later splits that displayed text on "/" for WAN SLOT entries.
            all_interfaces = rs.Item(2)
            all_interfaces = functocheck_waninterfaces(all_interfaces)
            cbointerfacetype.Items.Add(all_interfaces)
        End While
        rs.Close()
    End Sub
    ''' <summary>
    ''' Only a close started by the user clears blnisfrunning; other close reasons leave it as it
    ''' is.
    ''' </summary>
    Private Sub frmdhcpbindings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub

    Private Sub frmdhcpbindings_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        fill_interfacetypecombo()
    End Sub

    Private Sub butclose_Click(sender As System.Object, e As System.EventArgs) Handles butclose.Click
        Me.Close()
    End Sub

    Private Sub cbointerfacetype_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cbointerfacetype.KeyPress
        ' Swallowing every key press means the combo text can only come from choosing a listed
        ' item.
        e.Handled = True
    End Sub
End Class
