' Collects IPv6 OSPF settings for the current device and turns each one into a device command,
' plus a lab answer check. On load, the interface list is filled from riptbl using the device's
' index from rdevtble. On OK, each command is sent by setting the shared prompt and query_rec and
' calling multicmdlevelcheck2. A matching key string is then checked against LabGUI_CorAnswers for
' gintlabind and deviceused. When every expected answer for that device is marked, the device's
' row in Lab_GUIAnswers is flagged as a success and gblnlabsuccess is raised.
Imports System.Data.OleDb
Public Class frmipv6ospfconfiguration
    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
    Private Sub frmipv6ospfconfiguration_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close with reason UserClosing clears blnisfrunning; other close reasons leave the
        ' flag as it was.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub
    ''' <summary>
    ''' Steps run in a fixed order: interface, optional ipv6 enable, then the per-interface OSPF
    ''' line, then the router block. Each Exit Sub on bad input stops after the commands already
    ''' sent and keeps the form open.
    ''' </summary>
    Private Sub butok_Click(sender As Object, e As EventArgs) Handles butok.Click
        Dim tmpvalue As String = ""
        If cbointerface.Text <> "" Then
            prompt = "(config)#"
            query_rec = "interface " & cbointerface.Text & ""
            multicmdlevelcheck2()
            If chkipv6enable.Checked = True Then
                prompt = "(config-if)#"
                query_rec = "ipv6 enable"
                multicmdlevelcheck2()
                ' The answer key is the interface name, "#" and the command text, e.g. "Fa0/0#ipv6
                ' enable".
                tmpvalue = cbointerface.Text & "#" & "ipv6 enable"
                checkfor_userans(tmpvalue)
            End If
            ' The ids are checked only here, after the interface and ipv6 enable steps above have
            ' already been sent and scored.
            If txtospfprocid.Text <> "" Then
                If condfor_areaprocid(txtospfprocid.Text) = False Then
                    MsgBox("Invalid process id (value must be between 0-65535)", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtospfprocid.Text = ""
                    txtospfprocid.Focus()
                    Exit Sub
                End If
            End If
            If txtareaid.Text <> "" Then
                If condfor_areaprocid(txtareaid.Text) = False Then
                    MsgBox("Invalid area id (value must be between 0-65535)", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtareaid.Text = ""
                    txtareaid.Focus()
                    Exit Sub
                End If
            End If
            ' The OSPF interface line needs both ids; if only one is filled in, nothing is sent
            ' for this step.
            If txtareaid.Text <> "" And txtospfprocid.Text <> "" Then
                If cbointerface.Text <> "" Then
                    prompt = "(config)#"
                    query_rec = "interface " & cbointerface.Text & ""
                    ' The interface command is sent again so the following ipv6 ospf line is
                    ' entered at the (config-if)# level.
                    multicmdlevelcheck2()
                Else
                    MsgBox("Please select the interface", MsgBoxStyle.OkOnly, "CYDEVEX")
                    cbointerface.Focus()
                    Exit Sub
                End If
                prompt = "(config-if)#"
                query_rec = "ipv6 ospf " & txtospfprocid.Text & " area " & txtareaid.Text & ""
                multicmdlevelcheck2()
                ' For example, interface Fa0/0 with process 1 and area 0 gives the key
                ' "Fa0/0#1#0".
                tmpvalue = cbointerface.Text & "#" & txtospfprocid.Text & "#" & txtareaid.Text
                checkfor_userans(tmpvalue)
            End If
        End If

        ' The router block does not depend on the interface selection and runs even when no
        ' interface is chosen.
        If txtospfrouterprocid.Text <> "" Then
            If condfor_areaprocid(txtospfrouterprocid.Text) = False Then
                MsgBox("Invalid router process id (value must be between 0-65535)", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtospfrouterprocid.Text = ""
                txtospfrouterprocid.Focus()
                Exit Sub
            End If
            prompt = "(config)#"
            query_rec = "ipv6 router ospf " & txtospfrouterprocid.Text & ""
            multicmdlevelcheck2()
            tmpvalue = "ipv6 router ospf" & "#" & txtospfrouterprocid.Text
            checkfor_userans(tmpvalue)
            ' A router-id is sent only when a router process id was also given, since it belongs
            ' to the (config-router)# level.
            If txtrouterid.Text <> "" Then
                If CheckValidate(txtrouterid.Text) = False Then
                    MsgBox("Invalid router id", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtrouterid.Text = ""
                    txtrouterid.Focus()
                    Exit Sub
                End If
                prompt = "(config-router)#"
                query_rec = "router-id " & txtrouterid.Text & ""
                multicmdlevelcheck2()
                tmpvalue = "router-id" & "#" & txtrouterid.Text
                checkfor_userans(tmpvalue)
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears gblnlabsuccess, then reads every expected-answer row for this lab and device. Its
    ''' corans column, item 3, is compared with the key without regard to case, so "fa0/0#ipv6
    ''' enable" matches "Fa0/0#IPV6 ENABLE". Each match sets userans on that row, and completion is
    ''' checked again after every match.
    ''' </summary>
    Private Sub checkfor_userans(ByVal tmpuservalue As String)
        Dim cmd, cmd1 As OleDbCommand
        gblnlabsuccess = False
        Dim dr As OleDbDataReader
        Dim tmpquestion As String
        Dim tmpanswer As String
        Dim tmpusercorans, tmpdevname As String

        cmd = New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr = cmd.ExecuteReader()
        While dr.Read()
            tmpdevname = CType(dr.Item(1), String)
            tmpquestion = CType(dr.Item(2), String)
            tmpanswer = CType(dr.Item(3), String)
            tmpusercorans = CType(dr.Item(5), String)
            ' The query already filters by devname; this check repeats the filter in code with an
            ' ordinary string comparison.
            If tmpdevname = deviceused Then
                If UCase(tmpuservalue) = UCase(tmpanswer) Then
                    cmd1 = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    cmd1.Parameters.AddWithValue("@devname", If(deviceused, ""))
                    cmd1.Parameters.AddWithValue("@corans", If(tmpanswer, ""))
                    cmd1.ExecuteNonQuery()
                    If checkfor_corans() = True Then
                        update_labanswerstable()
                    End If
                End If
            End If
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Counts all rows for the lab and device and those with userans set. It returns True only when
    ''' the two counts are equal, e.g. 4 of 4 gives True and 3 of 4 gives False.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim cmd2, cmd3 As OleDbCommand
        Dim dr2, dr3 As OleDbDataReader
        Dim corans_count, userans_count As Integer
        cmd2 = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd2.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr2 = cmd2.ExecuteReader()
        dr2.Read()
        corans_count = CType(dr2.Item(0), Integer)
        dr2.Close()
        cmd3 = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        cmd3.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr3 = cmd3.ExecuteReader()
        dr3.Read()
        userans_count = CType(dr3.Item(0), Integer)
        dr3.Close()

        ' A device with no rows gives 0 = 0 and would also return True.
        If corans_count = userans_count Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
    ''' <summary>
    ''' Marks the lab as succeeded only on the first change from not succeeded. If it was already
    ''' set, gblnlabsuccess stays False from the reset in checkfor_userans.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim cmd5, cmd6 As OleDbCommand
        Dim dr5 As OleDbDataReader
        Dim blnlabsuccess As Boolean
        cmd5 = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd5.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr5 = cmd5.ExecuteReader
        If dr5.HasRows Then
            dr5.Read()
            blnlabsuccess = CType(dr5.Item(0), Boolean)
        End If
        dr5.Close()
        ' With no row for the device, blnlabsuccess keeps its default False. gblnlabsuccess is
        ' then set True, but the update matches no row.
        If blnlabsuccess = False Then
            gblnlabsuccess = True
            cmd6 = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            cmd6.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cmd6.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' The range is inclusive: "0" and "65535" pass, while "65536" fails.
    ''' </summary>
    Private Function condfor_areaprocid(ByVal cmndvalue As String) As Boolean
        condfor_areaprocid = False
        If CDbl(cmndvalue) >= 0 And CDbl(cmndvalue) <= 65535 Then
            condfor_areaprocid = True
        End If
    End Function

    Private Sub cbointerface_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbointerface.KeyPress
        ' Every key press is discarded, so the interface can only be picked from the loaded list.
        e.Handled = True
    End Sub

    Private Sub txtospfprocid_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtospfprocid.KeyPress
        ' Only digits and control keys such as Backspace reach the box, so the field holds whole
        ' numbers; the range is checked on OK.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtospfrouterprocid_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtospfrouterprocid.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtareaid_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtareaid.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub frmipv6ospfconfiguration_Load(sender As Object, e As EventArgs) Handles Me.Load
        fetch_interface()
    End Sub

    ''' <summary>
    ''' Looks up the device index, then lists the interface names stored under that ref. Each name
    ''' is passed through functocheck_waninterfaces before it is added to the list.
    ''' </summary>
    Private Sub fetch_interface()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim tmpifstr As String = ""
        Dim tmpdevindex As Integer
        tmpdevindex = functoret_devindex()
        cmd = New OleDbCommand("select int_name from " & riptbl & " where ref=" & tmpdevindex, con)
        dr = cmd.ExecuteReader()
        While dr.Read
            tmpifstr = CType(dr.Item(0), String)
            tmpifstr = functocheck_waninterfaces(tmpifstr)
            cbointerface.Items.Add(tmpifstr)
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Returns the first column of the first row matching deviceused. If no row matches, the
    ''' function returns Integer's default 0, so fetch_interface queries ref=0.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows = True Then
            Dim devindex As Integer
            dr.Read()
            devindex = CType(dr.Item(0), Integer)
            functoret_devindex = devindex
        End If
        dr.Close()
    End Function
End Class
