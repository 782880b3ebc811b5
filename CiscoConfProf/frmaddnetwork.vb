' A dialog that takes a network address, plus a wildcard mask and area when the protocol is OSPF,
' and checks the matching router commands against the current lab. The caller fixes the protocol
' and a number in the constructor. The OK handler checks that no box is empty, then sends each
' command through the shared prompt/query_rec pair and multicmdlevelcheck2. It then passes a
' '#'-joined answer key to checkfor_userans, which marks matching database rows and calls
' checkfor_corans and update_labanswerstable to flag the lab complete. The database work uses con,
' gintlabind and deviceused from outside the class, so a connection must already be open.
Imports System.Data.OleDb

Public Class frmaddnetwork
    ''' <summary>
    ''' Protocol name set by the caller and compared to "RIP", "EIGRP", "OSPF" and "BGP". Any other
    ''' value issues no commands, leaves strcmddeldet unchanged and still closes the form.
    ''' </summary>
    Dim strprotsel As String
    ''' <summary>
    ''' For RIP, only the value 2 matters, because it adds the "version 2" lines. For the other
    ''' protocols it is the number appended to the router command, and it is also copied into
    ''' versno.
    ''' </summary>
    Dim intversno As Integer
    ''' <summary>
    ''' Both values are stored here, before Load runs, so Load can already decide whether to show
    ''' the OSPF-only controls.
    ''' </summary>
    Public Sub New(ByVal strprot As String, ByVal intversionnum As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        strprotsel = strprot
        intversno = intversionnum
    End Sub
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim strnetadd As String = ""
        Dim strwildmask As String = ""
        Dim strcmdtyped As String
        ' Cleared before any answer is checked, so the flag reflects only this click.
        gblnlabsuccess = False
        ' These checks only catch empty boxes. The 0-255 range is enforced by the TextChanged
        ' handlers, and only once a box holds three characters, since one or two digits can never
        ' exceed 99.
        If txtipadd1.Text = "" Then
            txtipadd1.Focus()
            MsgBox("invalid network address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If
        If txtipadd2.Text = "" Then
            txtipadd2.Focus()
            MsgBox("invalid network address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If
        If txtipadd3.Text = "" Then
            txtipadd3.Focus()
            MsgBox("invalid network address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If
        If txtipadd4.Text = "" Then
            txtipadd4.Focus()
            MsgBox("invalid network address,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If
        strnetadd = txtipadd1.Text & "." & txtipadd2.Text & "." & txtipadd3.Text & "." & txtipadd4.Text
        ' Only OSPF needs the mask and area; for the other protocols strwildmask stays "".
        If strprotsel = "OSPF" Then
            If txtwmask1.Text = "" Then
                txtwmask1.Focus()
                MsgBox("invalid wildcard mask,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
                Exit Sub
            End If
            If txtwmask2.Text = "" Then
                txtwmask2.Focus()
                MsgBox("invalid wildcard masks,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
                Exit Sub
            End If
            If txtwmask3.Text = "" Then
                txtwmask3.Focus()
                MsgBox("invalid wildcard mask,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
                Exit Sub
            End If
            If txtwmask4.Text = "" Then
                txtwmask4.Focus()
                MsgBox("invalid wildcard mask,please check", MsgBoxStyle.OkOnly, "CYDEVEX")
                Exit Sub
            End If
            strwildmask = txtwmask1.Text & "." & txtwmask2.Text & "." & txtwmask3.Text & "." & txtwmask4.Text
            If txtospfarea.Text = "" Then
                MsgBox("Enter the OSPF area", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtospfarea.Focus()
                Exit Sub
            End If
            ' The area is only tested to be numeric; no range is applied here.
            If Not IsNumeric(txtospfarea.Text) Then
                MsgBox("Enter valid ospf area id", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtospfarea.Text = ""
                txtospfarea.Focus()
                Exit Sub
            End If
        End If

        ' Each command sets prompt first and then query_rec, because multicmdlevelcheck2 reads
        ' both. The router line is sent at "(config)#" before the sub-commands at
        ' "(config-router)#", matching the order a device would need.
        If strprotsel = "RIP" Then
            prompt = "(config)#"
            query_rec = "router rip"
            multicmdlevelcheck2()
            If intversno = 2 Then
                prompt = "(config-router)#"
                query_rec = "version 2"
                multicmdlevelcheck2()
            End If
            prompt = "(config-router)#"
            query_rec = "network " & strnetadd
            multicmdlevelcheck2()

            strcmdtyped = "rip#" & strnetadd
            checkfor_userans(strcmdtyped)
        ElseIf strprotsel = "EIGRP" Then
            prompt = "(config)#"
            query_rec = "router eigrp " & intversno
            ' Copies the process/AS number into the shared versno before the router command is
            ' checked.
            versno = intversno
            multicmdlevelcheck2()
            prompt = "(config-router)#"
            query_rec = "network " & strnetadd
            multicmdlevelcheck2()

            strcmdtyped = "eigrp#" & intversno & "#" & strnetadd
            checkfor_userans(strcmdtyped)
        ElseIf strprotsel = "OSPF" Then
            prompt = "(config)#"
            query_rec = "router ospf " & intversno
            versno = intversno
            multicmdlevelcheck2()
            prompt = "(config-router)#"
            query_rec = "network " & strnetadd & " " & strwildmask & " area " & txtospfarea.Text
            multicmdlevelcheck2()
            strcmdtyped = "ospf#" & intversno & "#" & strnetadd & "#" & strwildmask & "#" & txtospfarea.Text
            checkfor_userans(strcmdtyped)
        ElseIf strprotsel = "BGP" Then
            prompt = "(config)#"
            query_rec = "router bgp " & intversno
            versno = intversno
            multicmdlevelcheck2()
            prompt = "(config-router)#"
            query_rec = "network " & strnetadd
            multicmdlevelcheck2()
            strcmdtyped = "bgp#" & intversno & "#" & strnetadd
            checkfor_userans(strcmdtyped)
        End If

        ' This text is built separately from the commands issued above. RIP and EIGRP add "no
        ' auto-summary", which was never checked. BGP gets only the router and network lines.
        If strprotsel = "RIP" Then
            If intversno = 2 Then
                strcmddeldet = "router rip" & vbCrLf & "version 2" & vbCrLf & "no auto-summary" & vbCrLf & "network " & strnetadd
                ' RIP version 2 also checks a second key, the bare text "version 2", so a lab can
                ' hold it as a separate answer.
                strcmdtyped = "version 2"
                checkfor_userans(strcmdtyped)
            Else
                strcmddeldet = "router rip" & vbCrLf & "no auto-summary" & vbCrLf & "network " & strnetadd
            End If

        ElseIf strprotsel = "EIGRP" Then
            strcmddeldet = "router eigrp " & intversno & vbCrLf & "no auto-summary" & vbCrLf & "network " & strnetadd
        ElseIf strprotsel = "OSPF" Then
            strcmddeldet = "router ospf " & intversno & vbCrLf & "network " & strnetadd & " " & strwildmask & " area " & txtospfarea.Text
        ElseIf strprotsel = "BGP" Then
            strcmddeldet = "router bgp " & intversno & vbCrLf & "network " & strnetadd
        End If
        ' strcmddeldet is set before closing so the caller can read the command block after the
        ' dialog ends.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Marks the matching expected answer as done for this lab and device. If every answer for the
    ''' device is then done, it records the lab as completed. gblnlabsuccess is reset once per OK
    ''' click, so it is True afterwards if any call in that click completed the lab.
    ''' </summary>
    Private Sub checkfor_userans(ByVal strcmdtyped As String)
        Dim cmd As OleDbCommand
        Dim cmd1 As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strdevname As String
        Dim strcorans As String
        ' OLE DB parameters are positional, so the AddWithValue calls must follow the order of the
        ' "?" marks. The labind value is concatenated into the text instead.
        cmd = New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        ' Appending "" turns a Nothing device name into an empty string, so the parameter always
        ' carries a value.
        cmd.Parameters.AddWithValue("@devname", deviceused & "")
        dr = cmd.ExecuteReader()

        Do While dr.Read()
            ' Columns are read by position from "select *", so index 1 (device) and index 3
            ' (answer) depend on the table's column order.
            strdevname = dr.Item(1)
            strcorans = dr.Item(3)
            If strdevname = deviceused Then
                ' An ordinary equality test, so case and spacing must match the stored answer.
                If strcmdtyped = strcorans Then
                    ' This updates every row for this lab, device and answer, so duplicate answer
                    ' rows are all marked together.
                    cmd1 = New OleDbCommand("update LabGUI_CorAnswers set userans= true" & " where labind=" & gintlabind & " and devname=? and corans=?", con)
                    cmd1.Parameters.AddWithValue("@devname", deviceused & "")
                    cmd1.Parameters.AddWithValue("@corans", strcorans & "")

                    cmd1.ExecuteNonQuery()
                    'call the below sub routine based on the answer,if it matches with the user answer then the count has to be intialised as it indicates to 
                    'update the ans in the database(Lab_guiAnswer table) as the user has completed the lab task and the answer is correct
                    'so then the column labsuccess  will given the value 'Yes'
                    If checkfor_corans() = True Then
                        update_labanswerstable()

                    End If
                End If
            End If

        Loop
        dr.Close()
    End Sub
    ''' <summary>
    ''' Returns True when the device's total row count for the lab equals its count of rows with
    ''' userans set. For example, 3 rows with 2 marked gives False, and marking the third gives
    ''' True. Zero rows would also give True, but it is only called after a row has just been
    ''' marked.
    ''' </summary>
    Private Function checkfor_corans() As Boolean

        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim coranscount As Integer
        Dim uanscount As Integer
        cmd = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", deviceused & "")
        dr = cmd.ExecuteReader()

        dr.Read()
        ' count(*) returns a single row, so one Read is enough.
        coranscount = dr.Item(0)
        dr.Close()
        cmd = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and " & "devname=?", con)
        cmd.Parameters.AddWithValue("@devname", deviceused & "")
        dr = cmd.ExecuteReader()
        dr.Read()
        uanscount = dr.Item(0)
        dr.Close()
        If coranscount = uanscount Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Reads the stored labsuccess flag. Only when it is False does it set gblnlabsuccess and write
    ''' labsuccess=yes, so a lab already marked complete does not raise the flag again.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim blnlabcompl As Boolean
        Dim cmd2 As OleDbCommand
        Dim dr As OleDbDataReader

        cmd2 = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd2.Parameters.AddWithValue("@devname", deviceused & "")
        dr = cmd2.ExecuteReader()
        ' With no matching row, blnlabcompl keeps its default False. gblnlabsuccess is then still
        ' set, and the update that follows matches no rows.
        If dr.HasRows Then

            dr.Read()
            blnlabcompl = dr.Item(0)

        End If
        dr.Close()
        If blnlabcompl = False Then
            gblnlabsuccess = True
            cmd2 = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes" & " where labind=" & gintlabind & " and devname=?", con)
            cmd2.Parameters.AddWithValue("@devname", deviceused & "")
            cmd2.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Only a UserClosing reason clears gblnaddnetclose; other close reasons leave it as it was.
    ''' </summary>
    Private Sub frmaddnetwork_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim intreason As System.Windows.Forms.CloseReason
        intreason = e.CloseReason
        Select Case intreason
            Case System.Windows.Forms.CloseReason.UserClosing
                gblnaddnetclose = False
        End Select
    End Sub
    ''' <summary>
    ''' The OSPF controls are hidden first and shown only for OSPF, so other protocols see just the
    ''' address boxes.
    ''' </summary>
    Private Sub frmaddnetwork_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtipadd1.Focus()
        lblospfarea.Visible = False
        lblwildcardmask.Visible = False
        txtospfarea.Visible = False
        grpwildcardmask.Visible = False

        If strprotsel = "OSPF" Then
            lblospfarea.Visible = True
            lblwildcardmask.Visible = True
            txtospfarea.Visible = True
            grpwildcardmask.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The Right arrow moves to the next box. The first address box has no Left handler and the
    ''' last has no Right handler, so navigation stops at both ends.
    ''' </summary>
    Private Sub txtipadd1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd1.KeyDown
        If (e.KeyCode = Keys.Right) Then
            txtipadd2.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Drops any key that is neither a digit nor a control character, which keeps Backspace
    ''' working. Each of the eight octet boxes repeats this filter.
    ''' </summary>
    Private Sub txtipadd1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Once three characters are typed, a value such as "192" moves focus to the next box, while
    ''' "300" shows a message and clears the box. Clearing it fires TextChanged again with length 0,
    ''' which does nothing.
    ''' </summary>
    Private Sub txtipadd1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd1.TextChanged
        If Len(txtipadd1.Text) >= 3 Then
            If Val(txtipadd1.Text) >= 0 And Val(txtipadd1.Text) <= 255 Then
                txtipadd2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtipadd1.Text = ""
                txtipadd1.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub txtipadd2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd2.KeyDown
        If (e.KeyCode = Keys.Right) Then
            txtipadd3.Focus()
        ElseIf (e.KeyCode = Keys.Left) Then
            txtipadd1.Focus()
        End If
    End Sub

    Private Sub txtipadd2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    Private Sub txtipadd2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd2.TextChanged
        If Len(txtipadd2.Text) >= 3 Then
            If Val(txtipadd2.Text) >= 0 And Val(txtipadd2.Text) <= 255 Then
                txtipadd3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtipadd2.Text = ""
                txtipadd2.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub txtipadd3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd3.KeyDown
        If (e.KeyCode = Keys.Right) Then
            txtipadd4.Focus()
        ElseIf (e.KeyCode = Keys.Left) Then
            txtipadd2.Focus()
        End If
    End Sub

    Private Sub txtipadd3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    Private Sub txtipadd3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd3.TextChanged
        If Len(txtipadd3.Text) >= 3 Then
            If Val(txtipadd3.Text) >= 0 And Val(txtipadd3.Text) <= 255 Then
                txtipadd4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtipadd3.Text = ""
                txtipadd3.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub txtipadd4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd4.KeyDown
        If (e.KeyCode = Keys.Left) Then
            txtipadd3.Focus()
        End If
    End Sub

    Private Sub txtipadd4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid fourth octet moves focus to the first mask box, which is visible only for OSPF.
    ''' </summary>
    Private Sub txtipadd4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd4.TextChanged
        If Len(txtipadd4.Text) >= 3 Then
            If Val(txtipadd4.Text) >= 0 And Val(txtipadd4.Text) <= 255 Then
                txtwmask1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtipadd4.Text = ""
                txtipadd4.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub txtwmask1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtwmask1.KeyDown
        If (e.KeyCode = Keys.Right) Then
            txtwmask2.Focus()

        End If
    End Sub

    Private Sub txtwmask1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtwmask1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The mask boxes use the same three-digit 0-255 rule and the same message text as the address
    ''' boxes.
    ''' </summary>
    Private Sub txtwmask1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtwmask1.TextChanged
        If Len(txtwmask1.Text) >= 3 Then
            If Val(txtwmask1.Text) >= 0 And Val(txtwmask1.Text) <= 255 Then
                txtwmask2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtwmask1.Text = ""
                txtwmask1.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub txtwmask2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtwmask2.KeyDown
        If (e.KeyCode = Keys.Right) Then
            txtwmask3.Focus()
        ElseIf (e.KeyCode = Keys.Left) Then
            txtwmask1.Focus()
        End If
    End Sub

    Private Sub txtwmask2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtwmask2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    Private Sub txtwmask2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtwmask2.TextChanged
        If Len(txtwmask2.Text) >= 3 Then
            If Val(txtwmask2.Text) >= 0 And Val(txtwmask2.Text) <= 255 Then
                txtwmask3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtwmask2.Text = ""
                txtwmask2.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub txtwmask3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtwmask3.KeyDown
        If (e.KeyCode = Keys.Right) Then
            txtwmask4.Focus()
        ElseIf (e.KeyCode = Keys.Left) Then
            txtwmask2.Focus()
        End If
    End Sub

    Private Sub txtwmask3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtwmask3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    Private Sub txtwmask3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtwmask3.TextChanged
        If Len(txtwmask3.Text) >= 3 Then
            If Val(txtwmask3.Text) >= 0 And Val(txtwmask3.Text) <= 255 Then
                txtwmask4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtwmask3.Text = ""
                txtwmask3.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub txtwmask4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtwmask4.KeyDown
        If (e.KeyCode = Keys.Left) Then
            txtwmask3.Focus()
        End If
    End Sub

    Private Sub txtwmask4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtwmask4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid last mask octet moves focus to the OSPF area box.
    ''' </summary>
    Private Sub txtwmask4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtwmask4.TextChanged
        If Len(txtwmask4.Text) >= 3 Then
            If Val(txtwmask4.Text) >= 0 And Val(txtwmask4.Text) <= 255 Then
                txtospfarea.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtwmask4.Text = ""
                txtwmask4.Focus()
                Exit Sub
            End If
        End If
    End Sub
End Class
