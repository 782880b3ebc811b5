''' <summary>
''' form to display the properties of the switch
''' </summary>
Public Class frmSwdevicestats
    ''' <summary>
    ''' handles to close the window
    ''' </summary>
    Private Sub cmdclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdclose.Click
        ' Clears the shared address so the next form that opens does not reuse it.
        ipassign_dev = ""
        Me.Close()
    End Sub
    ''' <summary>
    ''' procedure to load the window and provide the values
    ''' </summary>
    Private Sub frmSwdevicestats_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Relies on devicenet and ipassign_dev having been set and con opened before the form
        ' loads.
        lblDeviceName.Text = devicenet & "(" & ipassign_dev & ")" & " " & "Properties "
        ' Selects the device's rows for its addressed interface types; only the first matching row
        ' fills the address and mask.
        Dim cmd As New OleDb.OleDbCommand("select * from ip where hostname = ? and (interfacetype = 'FastEthernet1' or interfacetype = 'Ethernet0' or interfacetype = 'GigabitEthernet1') ", con)
        cmd.Parameters.AddWithValue("hostname", If(devicenet, ""))
        Dim rd As OleDb.OleDbDataReader
        Dim connecteddev As String

        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            ' Columns are read by position, so column 1 must be the address and column 2 the mask.
            txtipadd.Text = IIf(IsDBNull(rd(1)), "unassigned", rd(1))
            txtmaskadd.Text = IIf(IsDBNull(rd(2)), "unassigned", rd(2))

        Else
            txtipadd.Text = "unassigned"
            txtmaskadd.Text = "unassigned"
        End If
        rd.Close()
        ' All remaining interfaces of the device are listed as ports.
        cmd = New OleDb.OleDbCommand("select * from ip where hostname = ? and interfacetype <> 'FastEthernet1' and interfacetype <> 'Ethernet0' and interfacetype <> 'GigabitEthernet1' ", con)
        cmd.Parameters.AddWithValue("hostname", If(devicenet, ""))
        rd = cmd.ExecuteReader()

        ' Each row adds one item to each of the three lists, so the same index refers to the same
        ' port in all three.
        While rd.Read

            lstports.Items.Add(rd(0))
            ' Column 4 is the connected flag; when it is set, columns 5 and 6 give the far device
            ' and port, shown joined as "device,port".
            If rd(4) = False Then
                lstConStat.Items.Add("Not Connected")

                connecteddev = ""
            Else
                lstConStat.Items.Add("Connected")
                Dim connecteddev1, connectport As String
                connecteddev1 = rd(5)
                connectport = rd(6)
                connecteddev = connecteddev1 & "," & connectport
            End If
            lstConhost.Items.Add(connecteddev)
        End While
        rd.Close()
    End Sub
End Class
