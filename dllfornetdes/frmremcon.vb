Imports System.Data.OleDb

''' <summary>
''' Dialog to choose a connection of the device devicenet to remove. Remove sets selinterface to
''' the chosen interface, which the caller then disconnects. An interface with Frame Relay
''' sub-interfaces opens their list in frmSubintProp instead (from_rem_con, rem_int_sel), where
''' each link is removed, and selinterface stays empty. Close leaves selinterface empty.
''' </summary>
Public Class frmremcon

    Private Sub frmremcon_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        selinterface = ""
        Dim cmd As New OleDbCommand("select interfacetype from ip where hostname = ? and connected = true", con)
        cmd.Parameters.AddWithValue("?", If(devicenet, ""))
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        While rdr.Read()
            lstRemInt.Items.Add(rdr(0))
        End While
        rdr.Close()
    End Sub

    Private Sub cmdremove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdremove.Click
        If lstRemInt.SelectedIndex < 0 Then
            MsgBox("Please select the connection to remove")
            Exit Sub
        End If
        Dim strint As String = lstRemInt.Text
        Dim cmd As New OleDbCommand("SELECT [sub_int_det].[sun_int_num],[sub_int_det].[todevice],[sub_int_det].[tointerface],[sub_int_det].[to_sub_int_num] FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [ip].hostname = ? and [ip].interfacetype = ? order by [sub_int_det].[sun_int_num] ", con)
        cmd.Parameters.AddWithValue("?", If(devicenet, ""))
        cmd.Parameters.AddWithValue("?", strint)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        If rdr.HasRows Then
            Dim frmsubint As New frmSubintProp
            While rdr.Read()
                frmsubint.lstintname.Items.Add(strint & "." & rdr(0))
                frmsubint.lstcondevname.Items.Add(rdr(1))
                frmsubint.lstintsubif.Items.Add(rdr(2) & "." & rdr(3))
            End While
            rdr.Close()
            from_rem_con = True
            rem_int_sel = strint
            frmsubint.lbltext.Text = "Sub Interface Configuration Details"
            frmsubint.ShowDialog()
            frmsubint.Dispose()
            Exit Sub
        End If
        rdr.Close()
        selinterface = strint
        Me.Close()
    End Sub
End Class
