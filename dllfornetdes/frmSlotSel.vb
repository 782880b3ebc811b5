Imports System.Data.OleDb

''' <summary>
''' Dialog shown when a configurable model (drag_device_cat) is dropped: one list per slot of the
''' model other than default_slot, offering that slot's modules from interface_info. OK fills
''' interfaces_selected with "&lt;slot&gt;/&lt;count&gt; &lt;type&gt;" per chosen module, for
''' example "WAN Slot 0/2 Serial", from which the caller adds the interfaces WAN Slot 0/Serial0 and
''' WAN Slot 0/Serial1. Every entry is cleared on load, so Cancel adds no module.
''' </summary>
Public Class frmSlotSel

    Private Sub frmSlotSel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        For i = 0 To 9
            interfaces_selected(i) = ""
        Next
        lbltext.Text = "Select the module of each slot of the " & drag_device_cat
        Dim cmd As New OleDbCommand("SELECT [slot_info].[slot_number], [interface_info].[interface_num], [interface_info].[interface_type] FROM (device_models INNER JOIN slot_info ON [device_models].[device_index]=[slot_info].[ref]) INNER JOIN interface_info ON [slot_info].[slot_index]=[interface_info].[ref] where [device_models].[device_model] = ? and [slot_info].[slot_number] <> 'default_slot' order by [slot_info].[slot_index]", con)
        cmd.Parameters.AddWithValue("?", If(drag_device_cat, ""))
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        Dim cboslot As ComboBox = Nothing
        While rdr.Read()
            ' A new slot gets its label and an empty list; its first choice, empty, means no module.
            If cboslot Is Nothing OrElse cboslot.Tag <> rdr(0) Then
                Dim lblslot As New Label
                lblslot.Text = rdr(0)
                lblslot.AutoSize = True
                tblslots.Controls.Add(lblslot)
                cboslot = New ComboBox
                cboslot.Tag = rdr(0)
                cboslot.DropDownStyle = ComboBoxStyle.DropDownList
                cboslot.Items.Add("")
                tblslots.Controls.Add(cboslot)
            End If
            cboslot.Items.Add(rdr(1) & " " & rdr(2))
        End While
        rdr.Close()
    End Sub

    Private Sub cmdok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdok.Click
        Dim i As Integer = 0
        For Each cboslot As Control In tblslots.Controls
            If TypeOf cboslot Is ComboBox AndAlso cboslot.Text <> "" AndAlso i <= 9 Then
                interfaces_selected(i) = cboslot.Tag & "/" & cboslot.Text
                i += 1
            End If
        Next
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
