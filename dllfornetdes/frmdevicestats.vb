' Shows the interface configuration of one device read through OleDb. On load, each row of the ip
' table whose hostname equals devicenet fills four parallel list boxes, one line per interface.
' Clicking an interface looks up its sub_int_det rows through a join on the ip table. If any
' exist, it shows them in a modal frmSubintProp. Both queries run on the shared connection con,
' which must already be open, and each reader is closed before its handler returns.
Imports System.Data.OleDb
Public Class frmdevicestats
    Private Sub cmdclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdclose.Click
        Me.Close()
    End Sub
    Private Sub lstInterfaces_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstInterfaces.Click
        Dim lststrint As String = lstInterfaces.Text
        ' Stores the clicked interface text in the shared rem_int_sel before the query runs.
        rem_int_sel = lststrint
        Dim blnhassubint As Boolean = False
        ' OleDb binds parameters by position, not by name, so the two AddWithValue calls must stay
        ' in the order of the ? marks: hostname first, then interface type.
        Dim cmdsubint As OleDbCommand = New OleDbCommand("SELECT [sub_int_det].[sun_int_num],[sub_int_det].[todevice],[sub_int_det].[tointerface],[sub_int_det].[to_sub_int_num] FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [ip].hostname = ? and [ip].interfacetype = ? order by [sub_int_det].[sun_int_num] ", con)
        cmdsubint.Parameters.AddWithValue("@hostname", devicenet)
        cmdsubint.Parameters.AddWithValue("@interfacetype", lststrint)
        Dim rdrsubint As OleDbDataReader = cmdsubint.ExecuteReader()
        Dim frmsubint As frmSubintProp = New frmSubintProp()
        While rdrsubint.Read()
            blnhassubint = True
            ' Each row adds one item to each of the three lists, which keeps them aligned by
            ' index; for example, interface Fa0/1 with sub number 10 is listed as Fa0/1.10.
            frmsubint.lstintname.Items.Add(lststrint & "." & rdrsubint(0))
            frmsubint.lstcondevname.Items.Add(rdrsubint(1))
            frmsubint.lstintsubif.Items.Add(rdrsubint(2) & "." & rdrsubint(3))
        End While

        rdrsubint.Close()

        ' The dialog opens only when at least one row was read.
        If (blnhassubint = True) Then
            frmsubint.lbltext.Text = "Sub Interface Configuration Details"
            frmsubint.ShowDialog()
            frmsubint.Dispose()
        End If
    End Sub

    Private Sub frmdevicestats_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim connec As String
        Dim constat As String = ""
        lblDeviceName.Text = devicenet & "(" & ipassign_dev & ") Interface Configuration Details "
        Dim cmdload As OleDbCommand = New OleDbCommand("select * from ip where hostname = ?", con)
        cmdload.Parameters.AddWithValue("@hostname", devicenet)
        Dim rdrload As OleDbDataReader = cmdload.ExecuteReader()
        While rdrload.Read()
            ' Columns are read by position from select *, so this depends on the ip table's column
            ' order: 0 is the interface, 1 the address, 2 the mask, and 4 to 6 the connection
            ' data.
            Me.lstInterfaces.Items.Add(rdrload(0))
            ' An empty value or "UA" is displayed as unassigned.
            If (rdrload(1) = "" Or rdrload(1) = "UA") Then
                Me.lstIpAddress.Items.Add("unassigned")
            Else
                Me.lstIpAddress.Items.Add(rdrload(1))
            End If

            If (rdrload(2) = "" Or rdrload(2) = "UA") Then
                Me.lstMaskAddress.Items.Add("unassigned")
            Else
                Me.lstMaskAddress.Items.Add(rdrload(2))
            End If
            If (rdrload(4) = True) Then
                ' If column 5 is empty, a prompt replaces it, and constat keeps its value from an
                ' earlier row or stays "", which leaves a trailing comma on the line.
                If (rdrload(5) = "") Then
                    connec = "Please Click on the interface to view Subinterface details"
                Else
                    connec = rdrload(5)
                    constat = rdrload(6)
                End If
                Dim concat As String = connec & "," & constat
                Me.lstConnections.Items.Add(concat)
            Else
                Dim concat As String = "not connected"
                Me.lstConnections.Items.Add(concat)

            End If

        End While

        rdrload.Close()
    End Sub
End Class
