''' <summary>
''' Removes a sub-interface link from the interface picked by devicenet and rem_int_sel, keeping the
''' ip and sub_int_det tables and the lines drawn on frmdesmain in step. cmdremove_Click takes the
''' sub-interface number from the list text, finds the local ip_index with fetch_ipindex and reads
''' the far end of the link. It then deletes the sub_int_det rows on both ends. functoret_connnum
''' decides whether the drawn line goes too, and update_iptablefor_connectionfield clears connected
''' flags and trims the lists. cmdclose_Click updates frmremcon's list when the form was opened from
''' there.
''' </summary>
Public Class frmSubintProp
    Dim strintname As String
    Dim strtmpval As String
    Private Sub cmdclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdclose.Click
        ' When opened from frmremcon, the selected entry there is removed if no connected ip row
        ' remains for the interface, and is otherwise only deselected. The flag is then reset so
        ' later closes skip this step.
        If from_rem_con = True Then

            Dim cm = New OleDb.OleDbCommand("SELECT * FROM ip where hostname = ? and interfacetype = ? and connected = yes ", con)
            cm.Parameters.AddWithValue("?", If(devicenet, ""))
            cm.Parameters.AddWithValue("?", If(rem_int_sel, ""))
            Dim objRdr = cm.ExecuteReader
            Dim remcon As frmremcon = Application.OpenForms("frmremcon")

            If objRdr.HasRows = False Then
                remcon.lstRemInt.Items.RemoveAt(remcon.lstRemInt.SelectedIndex)
            Else
                remcon.lstRemInt.SetSelected(remcon.lstRemInt.SelectedIndex, False)
            End If
            objRdr.Close()
            from_rem_con = False
        End If
        Me.Close()
    End Sub

    Private Sub cmdremove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdremove.Click
        If lstintname.Text = "" Then
            MsgBox("Please Select SubInterface to remove")
            Exit Sub
        End If

        Dim cm As OleDb.OleDbCommand
        Dim obj As OleDb.OleDbDataReader
        Dim intifindex As Integer
        Dim Num As Integer
        Dim i1 As Integer
        Dim strintname As String
        Dim strarr() As String
        Dim tmpto_device As String = ""
        Dim tmpto_int As String
        Dim count As Integer
        Dim tmpto_sub_int_num As String = ""
        Dim tmpfrom_int_num As Integer
        Dim cn As Integer

        tmpto_int = ""
        Dim frm As frmdesmain = Application.OpenForms("frmdesmain")

        strintname = lstintname.Text
        ' The entry must read as "<interface>.<number>". For example, "Fa0/1.20" gives strarr(1) =
        ' "20", which is converted to 20. Text without a dot leaves strarr(1) out of range.
        strarr = Split(strintname, ".")
        Dim intname As Integer = strarr(1)
        intifindex = fetch_ipindex()

        ' Reads the far end of this link: its device, its interface, its own sub-interface number
        ' and lineno, the slot of the drawn line. With no row, the tmp values stay empty or 0.
        cm = New OleDb.OleDbCommand("SELECT todevice,tointerface,to_sub_int_num,lineno FROM sub_int_det WHERE sun_int_num = " & intname & " and ref = " & intifindex & " ", con)
        obj = cm.ExecuteReader
        If obj.HasRows Then
            obj.Read()
            tmpto_device = obj(0)
            tmpto_int = obj(1)
            tmpto_sub_int_num = obj(2)
            tmpfrom_int_num = obj(3)
        End If

        obj.Close()

        ' count is the number of sub_int_det rows joining this interface to the same far
        ' interface. Below 2 means this was the last link between the pair, so the drawn line is
        ' removed as well.
        count = functoret_connnum(tmpto_device, tmpto_int)

        If count < 2 Then
            frm.move_drawint(tmpfrom_int_num, devicenet)
            '*********************** DELETE FROM ONE TO OTHER *********************************************
            cm = New OleDb.OleDbCommand("DELETE * FROM sub_int_det WHERE sun_int_num = " & intname & " and ref = " & intifindex, con)
            cm.ExecuteNonQuery()

            ' Finds the far interface's ip_index so that the mirror row there, keyed by the far
            ' sub-interface number, can be deleted. If no ip row matches, intifindex keeps the
            ' local value.
            cm = New OleDb.OleDbCommand("SELECT ip_index FROM ip where hostname = ? and interfacetype = ? ", con)
            cm.Parameters.AddWithValue("?", If(tmpto_device, ""))
            cm.Parameters.AddWithValue("?", If(tmpto_int, ""))
            obj = cm.ExecuteReader
            If obj.HasRows Then
                obj.Read()
                intifindex = obj(0)
            End If
            obj.Close()

            cm = New OleDb.OleDbCommand("DELETE * FROM sub_int_det WHERE sun_int_num = ? and ref = " & intifindex & "", con)
            cm.Parameters.AddWithValue("?", Val(tmpto_sub_int_num))
            cm.ExecuteNonQuery()

            ' Moves each later line's end points and colour down one slot in frm.Line1 to keep the
            ' drawn lines contiguous. For example, with lineno 3 and ln 5, slots 2 and 3 copy
            ' slots 3 and 4, slot 4 is hidden and ln becomes 4.
            For i1 = tmpfrom_int_num - 1 To ln - 2
                cn = tmpfrom_int_num + 1
                Num = tmpfrom_int_num

                cm = New OleDb.OleDbCommand("UPDATE ip SET lineno = " & Num & " where lineno = " & cn & "", con)
                cm.ExecuteNonQuery()

                cm = New OleDb.OleDbCommand("UPDATE sub_int_det SET lineno = " & Num & " where lineno = " & cn & "", con)
                cm.ExecuteNonQuery()
                frm.Line1(i1).X1 = frm.Line1(i1 + 1).X1
                frm.Line1(i1).X2 = frm.Line1(i1 + 1).X2
                frm.Line1(i1).Y1 = frm.Line1(i1 + 1).Y1
                frm.Line1(i1).Y2 = frm.Line1(i1 + 1).Y2

                frm.Line1(i1).BorderColor = frm.Line1(i1 + 1).BorderColor

            Next
            frm.Line1(ln - 1).Visible = False
            ln = ln - 1

            ' Renumbers both tables so that every lineno above the removed one drops by one,
            ' matching the shifted Line1 slots. Rows with lineno 0 are never changed.
            cm = New OleDb.OleDbCommand("UPDATE ip SET lineno = lineno - 1 where lineno > 0 and lineno > " & tmpfrom_int_num & "", con)
            cm.ExecuteNonQuery()
            cm = New OleDb.OleDbCommand("UPDATE sub_int_det SET lineno = lineno - 1 where lineno > 0 and lineno > " & tmpfrom_int_num & "", con)
            cm.ExecuteNonQuery()
            '*********************** END DELETE FROM ONE TO OTHER *********************************************

            MsgBox("The Connection has been removed successfully", , "Connection Removal Success")
        Else
            ' Other links still join the pair, so only the two sub_int_det rows are deleted and
            ' the drawing is left as it is.
            cm = New OleDb.OleDbCommand("DELETE * FROM sub_int_det WHERE sun_int_num = " & intname & " and ref = " & intifindex & " ", con)
            cm.ExecuteNonQuery()

            cm = New OleDb.OleDbCommand("SELECT ip_index FROM ip where hostname = ? and interfacetype = ? ", con)
            cm.Parameters.AddWithValue("?", If(tmpto_device, ""))
            cm.Parameters.AddWithValue("?", If(tmpto_int, ""))
            obj = cm.ExecuteReader
            If obj.HasRows Then
                obj.Read()
                intifindex = obj(0)
            End If
            obj.Close()
            cm = New OleDb.OleDbCommand("DELETE * FROM sub_int_det WHERE sun_int_num = ? and ref = " & intifindex & "", con)
            cm.Parameters.AddWithValue("?", Val(tmpto_sub_int_num))
            cm.ExecuteNonQuery()
            MsgBox("The Connection has been removed successfully", , "Connection Removal Success")
        End If

        ' Runs in both branches, after all deletes, so the connected flags reflect the remaining
        ' rows.
        update_iptablefor_connectionfield(tmpto_device, tmpto_int)
    End Sub
    Private Sub update_iptablefor_connectionfield(ByVal to_device As String, ByVal to_int As String)
        Dim cm As OleDb.OleDbCommand
        Dim obj As OleDb.OleDbDataReader
        Dim index As Integer

        ' If no sub_int_det row still references the local interface's ip_index, that interface is
        ' marked as not connected.
        cm = New OleDb.OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [ip].hostname = ? and [ip].interfacetype = ? ", con)
        cm.Parameters.AddWithValue("?", If(devicenet, ""))
        cm.Parameters.AddWithValue("?", If(rem_int_sel, ""))
        obj = cm.ExecuteReader
        If obj.HasRows = False Then
            obj.Close()
            cm = New OleDb.OleDbCommand("UPDATE ip SET connected = false  where hostname = ? and interfacetype = ? ", con)
            cm.Parameters.AddWithValue("?", If(devicenet, ""))
            cm.Parameters.AddWithValue("?", If(rem_int_sel, ""))
            cm.ExecuteNonQuery()
        End If
        obj.Close()

        ' Makes the same check for the far interface, using the device and interface read before
        ' the delete.
        cm = New OleDb.OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [ip].hostname = ? and [ip].interfacetype = ? ", con)
        cm.Parameters.AddWithValue("?", If(to_device, ""))
        cm.Parameters.AddWithValue("?", If(to_int, ""))
        obj = cm.ExecuteReader
        If obj.HasRows = False Then
            obj.Close()
            cm = New OleDb.OleDbCommand("UPDATE ip SET connected = false  where hostname = ? and interfacetype = ? ", con)
            cm.Parameters.AddWithValue("?", If(to_device, ""))
            cm.Parameters.AddWithValue("?", If(to_int, ""))
            cm.ExecuteNonQuery()
        End If
        obj.Close()
        ' The three lists hold one entry per link at the same index, so that index is removed from
        ' each. The count checks keep a shorter list from throwing.
        index = lstintname.SelectedIndex
        If index >= 0 Then
            lstintname.Items.RemoveAt(index)
            If index < lstcondevname.Items.Count Then lstcondevname.Items.RemoveAt(index)
            If index < lstintsubif.Items.Count Then lstintsubif.Items.RemoveAt(index)
        End If
    End Sub
    ''' <summary>
    ''' Counts the joined rows by reading them one at a time, since the data reader gives no row
    ''' count. Zero means no link joins the two interfaces.
    ''' </summary>
    Private Function functoret_connnum(ByVal to_device As String, ByVal to_int As String) As Integer
        Dim cm As OleDb.OleDbCommand
        Dim obj As OleDb.OleDbDataReader
        Dim Count As Integer = 0
        cm = New OleDb.OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [ip].hostname = ? and [ip].interfacetype = ? and [sub_int_det].todevice  = ? and [sub_int_det].tointerface  = ? ", con)
        cm.Parameters.AddWithValue("?", If(devicenet, ""))
        cm.Parameters.AddWithValue("?", If(rem_int_sel, ""))
        cm.Parameters.AddWithValue("?", If(to_device, ""))
        cm.Parameters.AddWithValue("?", If(to_int, ""))
        obj = cm.ExecuteReader
        While obj.Read()
            Count = Count + 1
        End While
        obj.Close()

        Return Count
    End Function
    ''' <summary>
    ''' Returns the ip_index of the first ip row matching the current device and interface. If
    ''' nothing matches, the function returns the Integer default of 0.
    ''' </summary>
    Private Function fetch_ipindex() As Integer
        Dim cm As OleDb.OleDbCommand
        Dim obj As OleDb.OleDbDataReader

        cm = New OleDb.OleDbCommand("SELECT ip_index FROM ip where hostname = ? and interfacetype = ? ", con)
        cm.Parameters.AddWithValue("?", If(devicenet, ""))
        cm.Parameters.AddWithValue("?", If(rem_int_sel, ""))
        obj = cm.ExecuteReader
        If obj.HasRows Then
            obj.Read()
            fetch_ipindex = obj(0)
        End If
        obj.Close()
    End Function


End Class
