' Lets the user assign an IP address and mask to one interface of the current device, stored in
' the ip table through the shared OleDb connection con, with devicenet as the host name. On load
' the form fills three parallel list boxes (interface, IP, mask) from that table. When
' ipassign_dev is one of six fixed values, it instead disables the lists and later uses a fixed
' interface name. Clicking an interface sets the label and list_sel_index. The assign button
' validates the input, refuses interfaces that have subinterfaces and addresses already used
' elsewhere, updates the row, and then rewrites the matching list rows.
Imports System.Text.RegularExpressions

Public Class frmIPassign
    ''' <summary>
    ''' Row index shared by all three list boxes; it is set on an interface click or on assign and
    ''' used after the update to replace the IP and mask rows at that same position.
    ''' </summary>
    Dim list_sel_index As Integer

    Private Sub txtipaddress_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipaddress.KeyPress
        ' Only digits, the dot and backspace get through; any other key is marked handled so it
        ' never reaches the box.
        Dim strnumbers As String = "0123456789." & vbBack & "."
        If Not strnumbers.Contains(CStr(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtmaskaddress_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtmaskaddress.KeyPress
        ' Same key filter as the IP box.
        Dim strnumbers As String = "0123456789." & vbBack & "."
        If Not strnumbers.Contains(CStr(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub frmIPassign_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim com As OleDb.OleDbCommand
        Dim ds As OleDb.OleDbDataReader
        'To clear the interface name and ip and mask address list boxes items
        lstintname.Items.Clear()
        lstipaddress.Items.Clear()
        lstmaskaddress.Items.Clear()
        ' Only the first row's interface name is used here, as the label's starting text.
        com = New OleDb.OleDbCommand("select interfacetype,ipadd,maskadd from ip where hostname = ? ", con)
        com.Parameters.AddWithValue("?", If(devicenet, ""))
        ds = com.ExecuteReader
        If ds.HasRows Then 'This condition satifies that when the selected device all ready exists in table
            ds.Read()
            lblintname.Text = ds(0)
        End If
        ds.Close()
        ' The same six-value test appears three times in this form; a change to the list must be
        ' made in each of them. For these values the lists stay disabled and the label shows the
        ' device name.
        If ipassign_dev <> "2950" And ipassign_dev <> "1912" And ipassign_dev <> "2960-24TT-L" And ipassign_dev <> "2960-8TC-L" And ipassign_dev <> "2970G-24T" And ipassign_dev <> "2960S-24PS-L" Then
            load_interfaces()
        Else
            lstintname.Enabled = False
            lstipaddress.Enabled = False
            lstmaskaddress.Enabled = False
            lblintname.Text = devicenet & " IP Configuration"
        End If

    End Sub

    Private Sub load_interfaces()
        Dim maskadress As String
        Dim ipadress As String
        Dim strlabel As String
        Dim com As OleDb.OleDbCommand
        Dim ds As OleDb.OleDbDataReader
        'To load the data into listboxes from ip table
        com = New OleDb.OleDbCommand("select interfacetype,ipadd,maskadd from ip where hostname = ? ", con)
        com.Parameters.AddWithValue("?", If(devicenet, ""))
        ds = com.ExecuteReader
        ' One entry per row is added to each list in reader order, so index i means the same row
        ' in all three lists; an empty or "UA" address is shown as Unassigned.
        While ds.Read()
            strlabel = ds(0) 'Interface name
            If ds(1) = "" Or ds(1) = "UA" Then
                ipadress = "Unassigned"
            Else
                ipadress = ds(1) 'IP address
            End If
            If ds(2) = "" Or ds(2) = "UA" Then
                maskadress = "Unassigned"
            Else
                maskadress = ds(2) 'Mask address
            End If
            lstintname.Items.Add(strlabel)
            lstipaddress.Items.Add(ipadress)
            lstmaskaddress.Items.Add(maskadress)
        End While
        ds.Close()
    End Sub

    Private Sub lstintname_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstintname.Click
        ' Guards against an empty list or a click that leaves nothing selected, which would give
        ' SelectedIndex -1.
        If lstintname.Items.Count > 0 Then
            If lstintname.SelectedItems.Count > 0 Then
                lblintname.Text = lstintname.Text
                list_sel_index = lstintname.SelectedIndex 'Index of selected Item in list box.
            End If
        End If
    End Sub

    Private Sub cmdipassign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdipassign.Click
        Dim strintname As String
        Dim strmaskadd As String
        Dim stripadd As String
        Dim blnvalidip As Boolean
        Dim blnvalidmask As Boolean
        strintname = ""
        ' When nothing is selected the index falls back to 0, the first list row, while the label
        ' keeps the interface it already shows.
        If lstintname.Items.Count > 0 Then
            If lstintname.SelectedItems.Count > 0 Then
                lblintname.Text = lstintname.Text
                list_sel_index = lstintname.SelectedIndex 'Index of selected Item in list box.
            Else
                list_sel_index = 0
            End If
        Else
            list_sel_index = 0
        End If
        If validate_data() = False Then
            Return
        End If
        If ipassign_dev <> "2950" And ipassign_dev <> "1912" And ipassign_dev <> "2960-24TT-L" And ipassign_dev <> "2960-8TC-L" And ipassign_dev <> "2970G-24T" And ipassign_dev <> "2960S-24PS-L" Then
            strintname = lblintname.Text
            Dim com As OleDb.OleDbCommand
            Dim ds As OleDb.OleDbDataReader
            ' Any sub_int_det row whose ref equals this interface's ip_index blocks assignment
            ' until those subinterfaces are removed.
            com = New OleDb.OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [ip].hostname = ? and [ip].interfacetype = ?", con)
            com.Parameters.AddWithValue("?", If(devicenet, ""))
            com.Parameters.AddWithValue("?", strintname)
            ds = com.ExecuteReader
            If ds.HasRows Then
                ds.Read()
                MsgBox("Please remove the subinterfaces to assign I.P address")
                ds.Close()
                Return
            End If
            ds.Close()
        ElseIf ipassign_dev = "2950" Then
            strintname = "FastEthernet1"
        ElseIf ipassign_dev = "1912" Then
            strintname = "Ethernet0"
        ElseIf ipassign_dev = "2960-24TT-L" Then
            strintname = "FastEthernet1"
        ElseIf ipassign_dev = "2960-8TC-L" Then
            strintname = "FastEthernet1"
        ElseIf ipassign_dev = "2960S-24PS-L" Then
            strintname = "FastEthernet1"
        ElseIf ipassign_dev = "2970G-24T" Then
            strintname = "GigabitEthernet1"
        End If

        stripadd = txtipaddress.Text
        strmaskadd = txtmaskaddress.Text
        ' Both fields go through the same dotted-quad regex; the branches below report which field
        ' failed and clear only that field, or both.
        blnvalidip = CheckValidate_ipaddress(stripadd)
        blnvalidmask = CheckValidate_ipaddress(strmaskadd)
        If blnvalidip = False And blnvalidmask = False Then
            MsgBox("Invalid IP address and Mask address")
            txtipaddress.Text = ""
            txtmaskaddress.Text = ""
            txtipaddress.Focus()
            Return
        ElseIf blnvalidip = False And blnvalidmask <> False Then
            MsgBox("Invalid IP address")
            txtipaddress.Text = ""
            txtipaddress.Focus()
            Return
        ElseIf blnvalidip <> False And blnvalidmask = False Then
            MsgBox("Invalid Mask address")
            txtmaskaddress.Text = ""
            txtmaskaddress.Focus()
            Return
        End If
        ' Runs after format checks, so the repeat query only ever sees well-formed addresses.
        If check_iprepeat(stripadd, strintname) = True Then
            MsgBox("This IP address is already assigned")
            txtipaddress.Text = ""
            txtmaskaddress.Text = ""
            txtipaddress.Focus()
            Return
        End If
        update_ip_table(stripadd, strmaskadd, strintname)
        txtipaddress.Text = ""
        txtmaskaddress.Text = ""
        If ipassign_dev <> "2950" And ipassign_dev <> "1912" And ipassign_dev <> "2960-24TT-L" And ipassign_dev <> "2960-8TC-L" And ipassign_dev <> "2970G-24T" And ipassign_dev <> "2960S-24PS-L" Then
            If lstipaddress.Items(list_sel_index) <> "" Then
                lstipaddress.Items.Remove(list_sel_index)
            End If
            If lstmaskaddress.Items(list_sel_index) <> "" Then
                lstmaskaddress.Items.Remove(list_sel_index)
            End If
            ' RemoveAt followed by Insert at the same index replaces the row in place and keeps
            ' the IP and mask lists aligned with the interface list; the lists show the entered
            ' text, not a reload from the table.
            lstipaddress.Items.RemoveAt(list_sel_index)
            lstipaddress.Items.Insert(list_sel_index, stripadd)
            lstmaskaddress.Items.RemoveAt(list_sel_index)
            lstmaskaddress.Items.Insert(list_sel_index, strmaskadd)
        End If
    End Sub

    Private Function check_iprepeat(ByVal stripadd As String, ByVal strintname As String) As Boolean
        Dim check_repeat As Boolean = False
        Dim com As OleDb.OleDbCommand
        Dim ds As OleDb.OleDbDataReader
        com = New OleDb.OleDbCommand("select * from ip where ipadd = ? And (hostname <> ? Or interfacetype <> ?) ", con)
        com.Parameters.AddWithValue("?", If(stripadd, ""))
        com.Parameters.AddWithValue("?", If(devicenet, ""))
        com.Parameters.AddWithValue("?", If(strintname, ""))
        ds = com.ExecuteReader
        If ds.HasRows Then
            ds.Read()
            check_repeat = True
            ds.Close()
        Else
            ds.Close()
        End If
        Return check_repeat
    End Function

    Private Sub update_ip_table(ByVal stripadd As String, ByVal strmaskadd As String, ByVal strintname As String)
        Dim com As OleDb.OleDbCommand
        ' Writes every ip row matching this host and interface; if none matches, nothing changes
        ' and no error is raised.
        com = New OleDb.OleDbCommand("UPDATE ip SET " & " ipadd  = ?, maskadd = ? where hostname = ? and interfacetype = ?", con)
        com.Parameters.AddWithValue("?", If(stripadd, ""))
        com.Parameters.AddWithValue("?", If(strmaskadd, ""))
        com.Parameters.AddWithValue("?", If(devicenet, ""))
        com.Parameters.AddWithValue("?", If(strintname, ""))
        com.ExecuteNonQuery()
    End Sub

    Private Function condto_checkipandmask(ByVal straddress As String, ByVal strtxt As String) As Boolean
        Dim check_conditions As Boolean
        Dim strArrip() As String
        Dim temp As Integer
        check_conditions = True  'Assume that all the combinations that are not restricted are right
        ' Exactly four dot-separated parts are required (UBound 3); CDbl raises an exception for a
        ' non-numeric part, such as the empty part in "1..2.3".
        strArrip = Split(straddress, ".", -1) 'Splitting ip address or mask address and storing them in array
        If UBound(strArrip) <> 3 Then
            check_conditions = False
        Else
            For temp = 0 To UBound(strArrip) - 1
                If CDbl(strArrip(temp)) >= 0 And CDbl(strArrip(temp)) <= 255 Then
                    check_conditions = True
                Else
                    check_conditions = False
                    Exit For
                End If
            Next
        End If
        Return check_conditions
    End Function

    Private Function validate_data() As Boolean
        Dim valid As Boolean
        valid = True
        ' Empty fields are checked first; a label that still reads "X" means no interface was
        ' chosen, and both fields are cleared.
        If txtipaddress.Text = "" Or txtmaskaddress.Text = "" Then
            MsgBox("Please fill in the IP and MASK address fields")
            valid = False
        ElseIf lblintname.Text = "X" Then
            MsgBox("Please select the Interface Name" & vbCrLf & "for which IP Address to be assigned")
            txtipaddress.Text = ""
            txtmaskaddress.Text = ""
            valid = False
        End If
        Return valid
    End Function

    Private Sub cmdclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdclose.Click
        ' Clears the device value so a later load of this form does not start from the previous
        ' device's setting.
        ipassign_dev = ""
        Me.Close()
    End Sub

    Public Function CheckValidate_ipaddress(ByVal strFindin As String) As Boolean
        Dim Regex As Regex
        Regex = New Regex("^(([01]?\d\d?|2[0-4]\d|25[0-5])\.){3}([01]?\d\d?|25[0-5]|2[0-4]\d)$")
        CheckValidate_ipaddress = True
        If Regex.IsMatch(strFindin) = True Then
            Return CheckValidate_ipaddress
        Else
            CheckValidate_ipaddress = False
            Return CheckValidate_ipaddress
        End If
    End Function
End Class
