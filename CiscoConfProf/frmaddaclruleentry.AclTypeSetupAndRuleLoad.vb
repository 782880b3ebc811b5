' Sets up an access-list rule entry dialog from a type string given to the constructor, and in
' edit mode fills it from the rule text held in query_rec1. On Load, checkfor_accesslistcond calls
' fetchacltype to take the "st", "ext" or "nam" prefix. That prefix picks which controls are
' enabled and which source and destination choices the combo boxes list. When strtexttype is "e",
' a matching fetch method splits the space-separated rule and loads its tokens into the action,
' protocol, address, mask and port controls. The four helpers that split dotted addresses into
' four text boxes each are shared by these parsers. On OK, a per-type check must pass before
' query_rec1 is cleared and the form closes.
Partial Public Class frmaddaclruleentry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays "" unless the constructor text contains a "#". With "" none of the type branches in
    ''' checkfor_accesslistcond or butok_Click match, so the form keeps its designer layout and OK
    ''' closes without any check.
    ''' </summary>
    Private stracltype As String = ""
    ''' <summary>
    ''' strtmptext is read later as type and number joined by "#", for example "ext#101". strtmptype
    ''' "e" selects edit mode. Both are only stored here and are first read in the Load handler.
    ''' </summary>
    Public Sub New(ByVal strtmptext As String, ByVal strtmptype As String)

        ' This call is required by the designer.
        InitializeComponent()
        strtmpacltype = strtmptext
        strtexttype = strtmptype
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmaddaclruleentry_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim closereas As CloseReason
        closereas = e.CloseReason
        ' Only a close whose reason is UserClosing clears blnbutendis; closes with other reasons,
        ' such as a system shutdown, leave it unchanged.
        If closereas = CloseReason.UserClosing Then
            blnbutendis = False

        End If
    End Sub

    Private Sub frmaddaclruleentry_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reset on every load, before the form is configured for the rule type.
        strcmddeldet = ""
        checkfor_accesslistcond()
    End Sub

    ''' <summary>
    ''' Each endiscontrols method fills the combo item lists first, and the fetch methods run after
    ''' it. The parsed rule text then sets Text on combos that already hold the matching items.
    ''' </summary>
    Private Sub checkfor_accesslistcond() 'sets up the form for the type of access-list
        fetchacltype()
        If stracltype = "st" Then ' if standard acl
            endiscontrols_forstacl()
            Me.Text = "Add a Standard Rule Entry"
        ElseIf stracltype = "ext" Then
            Me.Text = "Add an Extended Rule Entry"
            endiscontrols_forextacl() ' for extended acl

        ElseIf stracltype = "nam" Then ' for named acl
            Me.Text = "Add Named Access-List Entry"
            endiscontrols_fornamedacl()
        End If
        ' In add mode the controls stay as the setup method left them; only edit mode reads
        ' query_rec1.
        If strtexttype = "e" Then ' if its edit work then
            If stracltype = "st" Then ' if standard acl entry
                fetch_standardaclentries()
            ElseIf stracltype = "ext" Then
                fetch_extendedaclentries()
            ElseIf stracltype = "nam" Then
                fetch_namedaclentries()
            End If
        End If
    End Sub

    Private Sub fetchacltype()
        Dim inthashcount As Integer
        Dim arrstring() As String
        ' Example: "ext#101" splits to ("ext", "101"), giving UBound 1, so stracltype becomes
        ' "ext" and straclnum "101". Text with no "#" gives UBound 0, and both fields keep their
        ' earlier values. Parts after a second "#" are ignored.
        arrstring = Split(strtmpacltype, "#")
        inthashcount = UBound(arrstring)
        If inthashcount > 0 Then
            stracltype = arrstring(0)
            straclnum = arrstring(1)
        End If
    End Sub
    ''' <summary>
    ''' Extended rules use both source and destination, each with four address kinds. The address
    ''' and mask groups start hidden until a selection or the parser shows them.
    ''' </summary>
    Private Sub endiscontrols_forextacl() ' enables controls if extended acl
        grpdestnetwork.Enabled = True
        grphostprotservice.Enabled = True
        chklog.Enabled = True
        cbosourcetype.Items.Clear()
        cbosourcetype.Items.Add("A Network")
        cbosourcetype.Items.Add("IP Address")
        cbosourcetype.Items.Add("Any IP Address")
        cbosourcetype.Items.Add("host")
        lblsourceipadd.Visible = False
        grpsourceipadd.Visible = False
        lblsourcemask.Visible = False
        grpswmask.Visible = False

        cbodesttype.Items.Clear()
        cbodesttype.Items.Add("A Network")
        cbodesttype.Items.Add("IP Address")
        cbodesttype.Items.Add("Any IP Address")
        cbodesttype.Items.Add("host")
        lbldestipadd.Visible = False
        lbldestwildmask.Visible = False
        grpdestipadd.Visible = False
        grpdwmask.Visible = False
    End Sub
    ''' <summary>
    ''' Same as the extended setup, except the source list offers only "Any IP Address" and "host".
    ''' </summary>
    Private Sub endiscontrols_fornamedacl() ' enables controls if named acl
        grpdestnetwork.Enabled = True
        grphostprotservice.Enabled = True
        chklog.Enabled = True
        cbosourcetype.Items.Clear()
        cbosourcetype.Items.Add("Any IP Address")
        cbosourcetype.Items.Add("host")
        lblsourceipadd.Visible = False
        grpsourceipadd.Visible = False
        lblsourcemask.Visible = False
        grpswmask.Visible = False

        cbodesttype.Items.Clear()
        cbodesttype.Items.Add("A Network")
        cbodesttype.Items.Add("IP Address")
        cbodesttype.Items.Add("Any IP Address")
        cbodesttype.Items.Add("host")
        lbldestipadd.Visible = False
        lbldestwildmask.Visible = False
        grpdestipadd.Visible = False
        grpdwmask.Visible = False
    End Sub
    ''' <summary>
    ''' Standard rules match on source only, so the destination group, the protocol/service group
    ''' and the log box are disabled. cbodesttype is not refilled here.
    ''' </summary>
    Private Sub endiscontrols_forstacl() ' enables controls if standard acl
        grpdestnetwork.Enabled = False
        grphostprotservice.Enabled = False
        chklog.Enabled = False
        cbosourcetype.Items.Clear()
        cbosourcetype.Items.Add("A Network")
        cbosourcetype.Items.Add("IP Address")
        cbosourcetype.Items.Add("Any IP Address")
        cbosourcetype.Items.Add("host")
        lblsourceipadd.Visible = False
        lblsourcemask.Visible = False
        grpsourceipadd.Visible = False
        grpswmask.Visible = False
    End Sub

    Private Sub fetch_standardaclentries()
        Dim recbound As Integer
        Dim arrtmpst As String
        Dim arrstring() As String
        If query_rec1 <> "" Then
            arrtmpst = query_rec1
            arrstring = Split(arrtmpst, " ")
            recbound = UBound(arrstring)
            If recbound > 0 Then
                If recbound = 3 Then ' as we are reading host
                    cboaction.Text = arrstring(2)
                    If arrstring(3) = "any" Then
                        cbosourcetype.Text = "Any IP Address"
                    Else
                        cbosourcetype.Text = "IP Address"
                        grpsourceipadd.Visible = True
                        lblsourceipadd.Visible = True
                        assign_sourceipaddress(arrstring(3))

                    End If
                ElseIf recbound = 4 Then
                    cboaction.Text = arrstring(2)
                    If arrstring(3) = "host" Then
                        cbosourcetype.Text = "host"
                        grpsourceipadd.Visible = True
                        lblsourceipadd.Visible = True
                        assign_sourceipaddress(arrstring(4))
                    Else
                        cbosourcetype.Text = "A Network"
                        grpsourceipadd.Visible = True
                        lblsourceipadd.Visible = True
                        assign_sourceipaddress(arrstring(3))
                        lblsourcemask.Visible = True
                        grpswmask.Visible = True
                        assign_sourcemaskadd(arrstring(4))
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub assign_sourcemaskadd(ByVal tmpmask As String)
        Dim tmpstring() As String
        Dim tmpsipaddint As Integer
        tmpstring = Split(tmpmask, ".")
        tmpsipaddint = UBound(tmpstring)
        If tmpsipaddint > 0 Then
            txtswmask1.Text = tmpstring(0)
            txtswmask2.Text = tmpstring(1)
            txtswmask3.Text = tmpstring(2)
            txtswmask4.Text = tmpstring(3)
        End If
    End Sub

    ''' <summary>
    ''' Same split as assign_sourcemaskadd, but into the four source address boxes.
    ''' </summary>
    Private Sub assign_sourceipaddress(ByVal tmpipadd As String)
        Dim tmpstring() As String
        Dim tmpsipaddint As Integer
        tmpstring = Split(tmpipadd, ".")
        tmpsipaddint = UBound(tmpstring)
        If tmpsipaddint > 0 Then
            txtsipadd1.Text = tmpstring(0)
            txtsipadd2.Text = tmpstring(1)
            txtsipadd3.Text = tmpstring(2)
            txtsipadd4.Text = tmpstring(3)
        End If

    End Sub

    ''' <summary>
    ''' Token 1 is the list number, 2 the action, 3 the protocol, and 4 onward the source,
    ''' destination and optional port operator and number. The ElseIf branches are tested in order
    ''' and the first match wins, so a later branch only sees layouts that the earlier ones
    ''' rejected.
    ''' </summary>
    Private Sub fetch_extendedaclentries() ' access-list 100 permit ip any any
        Dim bol1 As Boolean = False
        Dim bol2 As Boolean = False
        Dim recbound As Integer
        Dim arrstring() As String
        Dim acldesttemp As String = "UA"
        Dim accesslistnum As Integer
        Dim destnamenum As String
        Dim destwildmaskstr As String
        Dim sportnum As String = "UA"
        Dim intdportno, intdportnametemp, intdportnametempwc As Integer
        Dim sporttype, sportnum1, sportnum2, sportnum3 As String
        Dim ipaddwithmask, ipaddwithdmask As String
        Dim ipaddtemp1, ipaddtemp2, ipaddtemp3 As Integer

        intdportno = 0
        Dim intcnt1 As Integer = 0
        arrstring = Split(query_rec1, " ")
        ipaddwithmask = arrstring(4)
        ' Nonzero when token 4 contains a dot, meaning the source is a literal address rather than
        ' a keyword such as "any" or "host".
        ipaddtemp1 = InStr(ipaddwithmask, ".")
        accesslistnum = arrstring(1)
        cboaction.Text = arrstring(2)
        sporttype = arrstring(3)
        ' UCase makes the protocol match case-insensitive; an unknown protocol leaves all four
        ' radio buttons as they were.
        If UCase(sporttype) = "IP" Then
            rdoip.Checked = True
        ElseIf UCase(sporttype) = "ICMP" Then
            rdoicmp.Checked = True
        ElseIf UCase(sporttype) = "UDP" Then
            rdoudp.Checked = True
        ElseIf UCase(sporttype) = "TCP" Then
            rdotcp.Checked = True
        End If
        ' Example: "access-list 100 permit tcp any any eq 80" has token 6 "eq" and token 7 "80",
        ' so the port operator shows "=" and the service shows "http".
        If arrstring(4) = "any" And arrstring(5) = "any" Then
            ipaddwithmask = "0.0.0.0"
            ipaddwithdmask = "255.255.255.255"
            destnamenum = "0.0.0.0"
            destwildmaskstr = "255.255.255.255"
            cbosourcetype.Text = "Any IP Address"
            lblsourceipadd.Visible = False
            grpsourceipadd.Visible = False
            lblsourcemask.Visible = False
            cbodesttype.Text = "Any IP Address"
            lbldestipadd.Visible = False
            grpdestipadd.Visible = False
            lbldestwildmask.Visible = False
            grpdwmask.Visible = False
            ' The UBound checks keep the optional operator and port reads within the array when
            ' the rule ends after the addresses.
            If UBound(arrstring) > 5 Then
                If Trim(arrstring(6)) <> "" Then
                    proctoassign_portnumtype(arrstring(6))
                End If
            End If
            If UBound(arrstring) > 6 Then
                If Trim(arrstring(7)) <> "" Then
                    intdportno = arrstring(7)
                    proctoassign_portname(intdportno)
                End If
            End If
        ElseIf ipaddtemp1 > 0 And arrstring(5) = "any" Then
            ipaddwithmask = ipaddwithmask
            ipaddwithdmask = "0.0.0.0"
            destnamenum = "0.0.0.0"
            destwildmaskstr = "255.255.255.255"
            cbosourcetype.Text = "IP Address"
            lblsourceipadd.Visible = True
            grpsourceipadd.Visible = True
            assign_sourceipaddress(ipaddwithmask)
            cbodesttype.Text = "Any IP Address"
            lbldestipadd.Visible = False
            grpdestipadd.Visible = False
            lbldestwildmask.Visible = False
            grpdwmask.Visible = False
            If UBound(arrstring) > 5 Then
                If Trim(arrstring(6)) <> "" Then
                    proctoassign_portnumtype(arrstring(6))

                End If
            End If
            If UBound(arrstring) > 6 Then
                If Trim(arrstring(7)) <> "" Then
                    intdportno = arrstring(7)
                    proctoassign_portname(intdportno)
                End If
            End If
        ElseIf arrstring(4) <> "host" And arrstring(6) = "any" Then
            ipaddwithmask = arrstring(4)
            ipaddwithdmask = arrstring(5)
            destnamenum = "0.0.0.0"
            destwildmaskstr = "255.255.255.255"
            cbosourcetype.Text = "A Network"
            lblsourceipadd.Visible = True
            grpsourceipadd.Visible = True
            assign_sourceipaddress(ipaddwithmask)
            assign_sourcemaskadd(ipaddwithdmask)
            cbodesttype.Text = "Any IP Address"
            lbldestipadd.Visible = False
            grpdestipadd.Visible = False
            lbldestwildmask.Visible = False
            grpdwmask.Visible = False
            If UBound(arrstring) > 7 Then
                If Trim(arrstring(7)) <> "" Then
                    proctoassign_portnumtype(arrstring(7))
                End If
                If Trim(arrstring(8)) <> "" Then
                    intdportno = arrstring(8)
                    proctoassign_portname(intdportno)
                End If
            End If
        ElseIf arrstring(4) = "host" And arrstring(6) <> "any" Then
            ipaddwithmask = arrstring(5)
            destnamenum = arrstring(6)
            ipaddwithdmask = "0.0.0.0"
            destwildmaskstr = arrstring(7)
            cbosourcetype.Text = "host"
            lblsourceipadd.Visible = True
            grpsourceipadd.Visible = True
            assign_sourceipaddress(ipaddwithmask)
            lblsourcemask.Visible = False
            grpswmask.Visible = False
            cbodesttype.Text = "A Network"
            lbldestipadd.Visible = True
            grpdestipadd.Visible = True
            assign_destipadd(destnamenum)
            lbldestwildmask.Visible = True
            grpdwmask.Visible = True
            assign_destmask(destwildmaskstr)
            If UBound(arrstring) > 6 Then
                If arrstring(7) <> "log" Then
                    destwildmaskstr = arrstring(7)
                End If
            End If
            If UBound(arrstring) > 7 Then
                If Trim(arrstring(8)) <> "" Then
                    proctoassign_portnumtype(arrstring(8))
                End If
            End If
            If UBound(arrstring) > 8 Then
                If Trim(arrstring(9)) <> "" Then
                    intdportno = arrstring(9)
                    proctoassign_portname(intdportno)
                End If
            End If
        ElseIf arrstring(4) = "any" And arrstring(5) = "host" Then
            ipaddwithmask = "0.0.0.0"
            ipaddwithdmask = "255.255.255.255"
            destnamenum = arrstring(6)
            destwildmaskstr = "0.0.0.0"
            If UBound(arrstring) > 7 Then
                acldesttemp = arrstring(7)
                proctoassign_portnumtype(acldesttemp)
                sportnum = arrstring(8)
            End If
            cbosourcetype.Text = "Any IP Address"
            lblsourceipadd.Visible = False
            grpsourceipadd.Visible = False
            lblsourcemask.Visible = False
            grpswmask.Visible = False
            cbodesttype.Text = "host"
            lbldestipadd.Visible = True
            grpdestipadd.Visible = True
            assign_destipadd(destnamenum)
            If UBound(arrstring) > 7 Then
                proctoassign_portname(sportnum)
            End If
        ElseIf UBound(arrstring) >= 7 And ipaddtemp1 > 0 And _
          arrstring(6) <> "host" And arrstring(5) <> "host" Then

            ipaddwithdmask = arrstring(5)
            ipaddtemp2 = InStr(ipaddwithdmask, ".")
            destnamenum = arrstring(6)
            ipaddtemp3 = InStr(destnamenum, ".")
            destwildmaskstr = arrstring(7)
            ipaddtemp3 = InStr(destwildmaskstr, ".")
            ipaddwithmask = ipaddwithmask
            ipaddwithdmask = ipaddwithdmask
            destnamenum = destnamenum
            destwildmaskstr = destwildmaskstr
            cbosourcetype.Text = "A Network"
            lblsourceipadd.Visible = True
            grpsourceipadd.Visible = True
            assign_sourceipaddress(ipaddwithmask)
            lblsourcemask.Visible = True
            grpswmask.Visible = True
            assign_sourcemaskadd(ipaddwithdmask)
            cbodesttype.Text = "A Network"
            lbldestipadd.Visible = True
            grpdestipadd.Visible = True
            lbldestwildmask.Visible = True
            grpdwmask.Visible = True
            assign_destipadd(destnamenum)
            assign_destmask(destwildmaskstr)
            If UBound(arrstring) > 8 Then
                proctoassign_portnumtype(arrstring(8))
                intdportno = arrstring(9)
                proctoassign_portname(intdportno)
            End If

        ElseIf arrstring(4) = "host" And arrstring(6) = "any" Then
            ipaddwithmask = arrstring(5)
            ipaddwithdmask = "0.0.0.0"
            destnamenum = "0.0.0.0"
            destwildmaskstr = "255.255.255.255"
            cbosourcetype.Text = "host"
            lblsourceipadd.Visible = True
            grpsourceipadd.Visible = True
            assign_sourceipaddress(ipaddwithmask)
            cbodesttype.Text = "Any IP Address"
            lbldestipadd.Visible = False
            grpdestipadd.Visible = False
            lbldestwildmask.Visible = False
            grpdwmask.Visible = False
            If UBound(arrstring) > 7 Then
                acldesttemp = arrstring(7)
                proctoassign_portnumtype(acldesttemp)
                sportnum = arrstring(8)
                proctoassign_portname(sportnum)
            End If
        ElseIf arrstring(6) = "host" Then
            ipaddwithmask = arrstring(4)
            ipaddwithdmask = arrstring(5)
            destnamenum = arrstring(7)
            destwildmaskstr = "0.0.0.0"
            cbosourcetype.Text = "A Network"
            lblsourceipadd.Visible = True
            grpsourceipadd.Visible = True
            assign_sourceipaddress(ipaddwithmask)
            lblsourcemask.Visible = True
            grpswmask.Visible = True
            assign_sourcemaskadd(ipaddwithdmask)
            cbodesttype.Text = "host"
            lbldestipadd.Visible = True
            grpdestipadd.Visible = True
            assign_destipadd(destnamenum)
            lbldestwildmask.Visible = False
            grpdwmask.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Same split as the source helpers, but into the four destination address boxes.
    ''' </summary>
    Private Sub assign_destipadd(ByVal tmpipadd As String)
        Dim tmpstring() As String
        Dim tmpsipaddint As Integer
        tmpstring = Split(tmpipadd, ".")
        tmpsipaddint = UBound(tmpstring)
        If tmpsipaddint > 0 Then
            txtdipadd1.Text = tmpstring(0)
            txtdipadd2.Text = tmpstring(1)
            txtdipadd3.Text = tmpstring(2)
            txtdipadd4.Text = tmpstring(3)
        End If
    End Sub

    ''' <summary>
    ''' Same split again, into the four destination wildcard boxes.
    ''' </summary>
    Private Sub assign_destmask(ByVal tmpipadd As String)
        Dim tmpstring() As String
        Dim tmpsipaddint As Integer
        tmpstring = Split(tmpipadd, ".")
        tmpsipaddint = UBound(tmpstring)
        If tmpsipaddint > 0 Then
            txtdwmask1.Text = tmpstring(0)
            txtdwmask2.Text = tmpstring(1)
            txtdwmask3.Text = tmpstring(2)
            txtdwmask4.Text = tmpstring(3)
        End If
    End Sub

    ''' <summary>
    ''' Turns the access-list port operator keyword into the symbol shown in the combo. Any other
    ''' token, such as "log", leaves the combo text unchanged.
    ''' </summary>
    Private Sub proctoassign_portnumtype(ByVal strporttype As String)
        If strporttype = "eq" Then
            cbodestportnum.Text = "="
        ElseIf strporttype = "lt" Then
            cbodestportnum.Text = "<"
        ElseIf strporttype = "gt" Then
            cbodestportnum.Text = ">"
        ElseIf strporttype = "neq" Then
            cbodestportnum.Text = "<>"
        End If
    End Sub
    ''' <summary>
    ''' Only ports 21, 23, 69, 80 and 110 have names here; any other number leaves the service combo
    ''' text as it was.
    ''' </summary>
    Private Sub proctoassign_portname(ByVal dpno As Integer)
        If dpno = 21 Then
            cbodestporttype.Text = "ftp"
        ElseIf dpno = 23 Then
            cbodestporttype.Text = "Telnet"
        ElseIf dpno = 69 Then
            cbodestporttype.Text = "tftp"
        ElseIf dpno = 80 Then
            cbodestporttype.Text = "http"
        ElseIf dpno = 110 Then
            cbodestporttype.Text = "POP3"
        End If
    End Sub
    ''' <summary>
    ''' Named entries have no "access-list n" prefix, so token 0 is the action, 1 the protocol and 2
    ''' onward the addresses. Only two layouts are read: a host source followed by a destination
    ''' network and wildcard, or "any any". Any other layout leaves the address controls as
    ''' endiscontrols_fornamedacl set them.
    ''' </summary>
    Private Sub fetch_namedaclentries() ' ' permit icmp 172.16.5.0 255.255.0.0 172.16.0.0
        Dim bol1 As Boolean = False
        Dim bol2 As Boolean = False
        Dim recbound As Integer
        Dim arrstring() As String
        Dim destnamenum, destwildmaskstr As String
        Dim ipaddwithmask, ipaddwithdmask As String
        arrstring = Split(query_rec1, " ")
        cboaction.Text = arrstring(0)
        If UCase(arrstring(1)) = "IP" Then
            rdoip.Checked = True
        ElseIf UCase(arrstring(1)) = "ICMP" Then
            rdoicmp.Checked = True
        ElseIf UCase(arrstring(1)) = "UDP" Then
            rdoudp.Checked = True
        ElseIf UCase(arrstring(1)) = "TCP" Then
            rdotcp.Checked = True
        End If
        If arrstring(2) = "host" Then
            ipaddwithmask = arrstring(3)
            destnamenum = arrstring(4)
            ipaddwithdmask = "0.0.0.0"
            destwildmaskstr = arrstring(5)
            cbosourcetype.Text = "host"
            lblsourceipadd.Visible = True
            grpsourceipadd.Visible = True
            lblsourcemask.Visible = False
            assign_sourceipaddress(ipaddwithmask)
            cbodesttype.Text = "A Network"
            lbldestipadd.Visible = True
            grpdestipadd.Visible = True
            grpdwmask.Visible = True
            lbldestwildmask.Visible = True
            assign_destipadd(destnamenum)
            assign_destmask(destwildmaskstr)
        ElseIf arrstring(2) = "any" And arrstring(3) = "any" Then
            ipaddwithmask = "0.0.0.0"
            ipaddwithdmask = "255.255.255.255"
            destnamenum = "0.0.0.0"
            destwildmaskstr = "255.255.255.255"
            cbosourcetype.Text = "Any IP Address"
            lblsourceipadd.Visible = False
            grpsourceipadd.Visible = False
            lblsourcemask.Visible = False
            cbodesttype.Text = "Any IP Address"
            lbldestipadd.Visible = False
            grpdestipadd.Visible = False
            grpdwmask.Visible = False
            lbldestwildmask.Visible = False
        End If
    End Sub

    Private Sub cbosourcetype_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbosourcetype.KeyPress
        ' Discarding every key press stops typed text, so the source kind can only come from the
        ' list items added by the setup methods.
        e.Handled = True
    End Sub
    Private Sub cbosourcetype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbosourcetype.SelectedIndexChanged
        ' The guard skips the moment when no item is selected. Each choice then shows only the
        ' address and mask groups that this kind of source needs.
        If cbosourcetype.SelectedIndex > -1 And _
        cbosourcetype.SelectedItem <> String.Empty Then
            If cbosourcetype.SelectedItem = "A Network" Then
                lblsourceipadd.Visible = True
                lblsourcemask.Visible = True
                grpsourceipadd.Visible = True
                grpswmask.Visible = True
                txtsipadd1.Focus()
            ElseIf cbosourcetype.SelectedItem = "IP Address" Then
                lblsourceipadd.Visible = True
                grpsourceipadd.Visible = True
                lblsourcemask.Visible = False
                grpswmask.Visible = False
                txtsipadd1.Focus()
            ElseIf cbosourcetype.SelectedItem = "Any IP Address" Then
                lblsourceipadd.Visible = False
                grpsourceipadd.Visible = False
                lblsourcemask.Visible = False
                grpswmask.Visible = False
                txtsipadd1.Focus()
            ElseIf cbosourcetype.SelectedItem = "host" Then
                lblsourceipadd.Visible = True
                grpsourceipadd.Visible = True
                lblsourcemask.Visible = False
                grpswmask.Visible = False
                txtsipadd1.Focus()
            End If
        End If
    End Sub

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click


        ' Each check must return True before the form closes; on False the dialog stays open with
        ' its input intact.
        If stracltype = "st" Then
            If condfor_stdaclnumber() = False Then
                Exit Sub
            End If
        ElseIf stracltype = "ext" Then
            If condfor_extaclnumber() = False Then
                Exit Sub
            End If
        ElseIf stracltype = "nam" Then
            If condfor_namedaclnumber() = False Then
                Exit Sub
            End If
        End If
        ' Cleared only after a passing check, so a failed check leaves the loaded rule text in
        ' place.
        query_rec1 = ""
        Me.Close()
    End Sub

    ''' <summary>
    ''' Radios are tested in the order icmp, ip, tcp, udp, and the first checked one gives the
    ''' lowercase protocol keyword. If none is checked, the result is "".
    ''' </summary>
    Private Function funtoret_prottype() As String

        Dim strchk1 As String = ""

        If rdoicmp.Checked = True Then
            strchk1 = "icmp"
        ElseIf rdoip.Checked = True Then
            strchk1 = "ip"
        ElseIf rdotcp.Checked = True Then
            strchk1 = "tcp"
        ElseIf rdoudp.Checked = True Then
            strchk1 = "udp"
        End If

        funtoret_prottype = strchk1
    End Function
End Class
