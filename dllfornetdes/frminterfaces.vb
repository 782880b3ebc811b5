Imports System.Data.OleDb

''' <summary>
''' Dialog to choose the interface of one end of a connection. The caller fills lstFreeInterfaces.
''' The first call (endcon False, from the connector dropped on the source device) sets
''' frominterface. The second (endcon True, from the click on the target device condev) sets
''' selinterface and records the link, which no other code writes: both ip rows, or for Frame
''' Relay a sub_int_det row at each end. Closing without OK sets concancel.
''' </summary>
Public Class frminterfaces

    Private Sub cmdok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdok.Click
        If lstFreeInterfaces.SelectedIndex < 0 Then
            MsgBox("Please select an interface", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If endcon = False Then
            frominterface = lstFreeInterfaces.Text
        Else
            selinterface = lstFreeInterfaces.Text
            save_connection()
            endcon = False
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub frminterfaces_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> DialogResult.OK Then
            concancel = True
            endcon = False
        End If
    End Sub

    ''' <summary>
    ''' Links fromdevice/frominterface with condev/selinterface on line ln. A serial cable is DCE at
    ''' the end it was dragged from and DTE at the other. Frame Relay keeps the interface itself
    ''' free of a far end (todevice '') and adds the next sub-interface number at each end.
    ''' </summary>
    Private Sub save_connection()
        from_conntype = If(int_cat = "Serial", "DCE", "UA")
        to_conntype = If(int_cat = "Serial", "DTE", "UA")
        new_connection = True
        If seldevcat = "Frame Relay" Then
            Dim fromref As Integer = fetch_ipindex(fromdevice, frominterface)
            Dim toref As Integer = fetch_ipindex(condev, selinterface)
            Dim fromsubint As Integer = fetch_nextsubint(fromref)
            Dim tosubint As Integer = fetch_nextsubint(toref)
            insert_subint(fromsubint, condev, selinterface, tosubint, fromref)
            insert_subint(tosubint, fromdevice, frominterface, fromsubint, toref)
            update_ip(fromdevice, frominterface, "", "", 0, from_conntype)
            update_ip(condev, selinterface, "", "", 0, to_conntype)
        Else
            update_ip(fromdevice, frominterface, condev, selinterface, ln, from_conntype)
            update_ip(condev, selinterface, fromdevice, frominterface, ln, to_conntype)
        End If
    End Sub

    Private Sub update_ip(ByVal hostname As String, ByVal interfacetype As String, ByVal todevice As String, ByVal tointerface As String, ByVal lineno As Integer, ByVal conntype As String)
        Dim cmd As New OleDbCommand("UPDATE ip SET connected = true, todevice = ?, tointerface = ?, lineno = ?, conn_type = ? where hostname = ? and interfacetype = ?", con)
        cmd.Parameters.AddWithValue("?", todevice)
        cmd.Parameters.AddWithValue("?", tointerface)
        cmd.Parameters.AddWithValue("?", lineno)
        cmd.Parameters.AddWithValue("?", conntype)
        cmd.Parameters.AddWithValue("?", If(hostname, ""))
        cmd.Parameters.AddWithValue("?", If(interfacetype, ""))
        cmd.ExecuteNonQuery()
    End Sub

    Private Sub insert_subint(ByVal subint As Integer, ByVal todevice As String, ByVal tointerface As String, ByVal tosubint As Integer, ByVal ref As Integer)
        Dim cmd As New OleDbCommand("INSERT into sub_int_det (sun_int_num,todevice,tointerface,lineno,to_sub_int_num,ref) values(?, ?, ?, ?, ?, ?)", con)
        cmd.Parameters.AddWithValue("?", subint)
        cmd.Parameters.AddWithValue("?", If(todevice, ""))
        cmd.Parameters.AddWithValue("?", If(tointerface, ""))
        cmd.Parameters.AddWithValue("?", ln)
        cmd.Parameters.AddWithValue("?", tosubint)
        cmd.Parameters.AddWithValue("?", ref)
        cmd.ExecuteNonQuery()
    End Sub

    Private Function fetch_ipindex(ByVal hostname As String, ByVal interfacetype As String) As Integer
        Dim cmd As New OleDbCommand("SELECT ip_index FROM ip where hostname = ? and interfacetype = ? ", con)
        cmd.Parameters.AddWithValue("?", If(hostname, ""))
        cmd.Parameters.AddWithValue("?", If(interfacetype, ""))
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        If rdr.Read() Then fetch_ipindex = rdr(0)
        rdr.Close()
    End Function

    ''' <summary>Sub-interfaces of one interface are numbered from 1.</summary>
    Private Function fetch_nextsubint(ByVal ref As Integer) As Integer
        Dim cmd As New OleDbCommand("SELECT max(sun_int_num) FROM sub_int_det where ref = ?", con)
        cmd.Parameters.AddWithValue("?", ref)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        fetch_nextsubint = 1
        If rdr.Read() AndAlso Not IsDBNull(rdr(0)) Then fetch_nextsubint = rdr(0) + 1
        rdr.Close()
    End Function
End Class
