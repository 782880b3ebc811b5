Imports System.Data.OleDb
''' <summary>
''' Attaches an access list to an interface of the device in use, inbound or outbound: sends
''' "interface X" and then "ip access-group acl in|out". Opened by frmaclrule's Associate, which
''' stays locked (blnbutendis) until this closes.
''' </summary>
Public Class frmaclassociateinterface
    ''' <summary>
    ''' The access-list number or name, shown in lblacl and placed in the "ip access-group" command.
    ''' </summary>
    Private straclnumname As String

    Public Sub New(ByVal stracl As String)
        InitializeComponent()
        straclnumname = stracl
    End Sub

    Private Sub frmaclassociateinterface_Load(sender As Object, e As EventArgs) Handles Me.Load
        lblacl.Text = straclnumname
        fill_interfacetypecombo()
    End Sub

    ''' <summary>
    ''' The interfaces of the device in use, as IOS names ("WAN Slot 0/serial1" shows as
    ''' "serial0/1").
    ''' </summary>
    Private Sub fill_interfacetypecombo()
        Dim valref As Integer
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        ' The device row is found by name, with a null deviceused searched as an empty string, and
        ' its first column becomes the ref key; if no row matches, valref stays 0 and the
        ' interface query runs with ref 0.
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rs = cmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            valref = rs.Item(0)
        End If
        rs.Close()
        cbointerfacetype.Items.Clear()
        cmd = New OleDbCommand("select * from " & riptbl & " where ref=?", con)
        cmd.Parameters.AddWithValue("@ref", valref)
        rs = cmd.ExecuteReader()
        While rs.Read()
            cbointerfacetype.Items.Add(functocheck_waninterfaces(rs.Item(2)))
        End While
        rs.Close()
    End Sub

    Private Sub butok_Click(sender As Object, e As EventArgs) Handles butok.Click
        If cbointerfacetype.Text = "" Then
            MsgBox("Select the interface to which the access list is applied", MsgBoxStyle.OkOnly, "CYDEVEX")
            cbointerfacetype.Focus()
            Exit Sub
        End If
        Dim strdirection As String = "in"
        If rdooutbound.Checked = True Then strdirection = "out"
        ' prompt and query_rec are set before each multicmdlevelcheck2 call: first the interface
        ' line at config level, then the access-group line at interface level.
        prompt = "(config)#"
        query_rec = "interface " & cbointerfacetype.Text
        multicmdlevelcheck2()
        prompt = "(config-if)#"
        query_rec = "ip access-group " & straclnumname & " " & strdirection
        ' The access-group text is kept in strcmd so it can be passed to checkfor_useranswers once
        ' the response has been checked.
        Dim strcmd As String = query_rec
        multicmdlevelcheck2()
        ' Only the response to the second call is tested: "nill" or empty means success, and any
        ' other text is shown while the form stays open.
        If response <> "nill" And response <> "" Then
            MsgBox(response)
            Exit Sub
        End If
        checkfor_useranswers(strcmd)
        Me.Close()
    End Sub

    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub cbointerfacetype_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbointerfacetype.KeyPress
        ' Typed keys are swallowed, so the interface can only be picked from the list.
        e.Handled = True
    End Sub

    Private Sub frmaclassociateinterface_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Me.Close from either button also reports UserClosing, so those closes reset blnbutendis
        ' as well.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub
End Class
