' Fills a device details form on load: the platform comes from a parameterized Device-table lookup
' on the selected device name, the hostname from the 'hostname' row of a table whose columns are
' named per device, and the remaining labels get fixed text. Both lookups run on the open
' connection con.
Imports System.Data.OleDb

Public Class frmdeviceinformation

    Private Sub frmdeviceinformation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblmodeltype.Text = fetchdevplatform
        lbltotmemory.Text = "375/512 MB"
        lbltotflashcapacity.Text = "249 MB"

        lbliosversion.Text = "15.1(4) MB"
        lbliosimage.Text = "-"
        lblhostname.Text = fetch_devicehostname
    End Sub
    Private Function fetch_devicehostname() As String
        fetch_devicehostname = ""
        Dim sources As New DataTable
        Dim adapter1 As New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        adapter1.Fill(sources)
        For Each rows As DataRow In sources.Rows
            For Each column As DataColumn In sources.Columns
                ' The column whose name matches deviceused, ignoring case, holds this device's
                ' value; a null cell yields "".
                If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                    fetch_devicehostname = If(IsDBNull(rows(column)), "", rows(column))
                    Exit For
                End If
            Next
            ' Only the first row is read; if no row matches, the result stays "".
            Exit For
        Next
        sources.Rows.Clear()
        Return fetch_devicehostname
    End Function
    Private Function fetchdevplatform() As String
        Dim devplatform As String = ""
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("select Dev_cat from Device where Device_Name = ?", con)
        ' A Nothing device name is sent as "".
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim sdr_devplatform As OleDbDataReader

        sdr_devplatform = cmd.ExecuteReader()
        Try
            If sdr_devplatform.HasRows Then
                sdr_devplatform.Read()
                devplatform = If(IsDBNull(sdr_devplatform(0)), "", sdr_devplatform(0))

            End If
        Finally
            ' Closing in Finally releases the reader even if reading fails, which frees con for
            ' later commands.
            sdr_devplatform.Close()
        End Try
        Return devplatform
    End Function

    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        Me.Close()
    End Sub
End Class
