' Shows one device's stored configuration in grid views whose layout depends on a mode key passed
' to the constructor: "ro" for host name, banner and secret password, "ua" for the user account,
' "vty" for the line password, "acl" for access rules and "mpls" for per-interface MPLS settings.
' Load builds the chosen layout and Activated refills it, reading through the shared OleDb
' connection con and selecting the device by the shared name deviceused. In the ACL mode three
' readers run in turn (standard, extended, then named lists), each handing a running row index to
' the next so that rows in dgdeviceprop and dgaclprop line up. Edit and add open a child form and
' set the shared flag blnbutendis, which keeps the buttons disabled and makes FormClosing refuse a
' user close while it stays True.
Imports System.Data.OleDb

Public Class frmadditionaltask

    ''' <summary>
    ''' Mode key, compared case-sensitively by StrComp in Load, Activated and both button handlers;
    ''' a value other than the five known keys leaves the grid unfilled and add and edit disabled.
    ''' </summary>
    Dim strtemptext As String

    ''' <summary>
    ''' The key has to be stored here because Load reads it as soon as the form is shown.
    ''' </summary>
    Public Sub New(ByVal strtmptext As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        strtemptext = strtmptext

    End Sub

    ''' <summary>
    ''' Rebuilds both grids for the access-rule view: dgdeviceprop gets one summary row per list and
    ''' dgaclprop the matching rule text, both written at the same index introwcounter. Standard
    ''' lists are written first, then the count of rows so far goes to fetch_extendedacldet, which
    ''' passes its own count on to fetch_namedacldet, so the order of these calls decides where each
    ''' kind of row lands.
    ''' </summary>
    Private Sub populate_grid_for_acl()
        Dim blntrue As Boolean
        Dim srcipstr As String
        Dim dstipstr As String
        Dim strcurrpermission As String
        Dim comm As OleDbCommand
        Dim lngrefdevfetch As Integer
        Dim reader As OleDbDataReader
        Dim introwcounter As Integer = 0
        Dim strusedby As String = ""
        ' Clearing rows and columns lets Activated call this again without stacking duplicate
        ' columns.
        dgdeviceprop.Rows.Clear()
        dgdeviceprop.Columns.Clear()

        dgdeviceprop.Columns.Add("col1", "Name/Number")
        dgdeviceprop.Columns.Item(0).Width = 150
        dgdeviceprop.Columns.Add("col2", "Used by")
        dgdeviceprop.Columns.Item(1).Width = 200
        dgdeviceprop.Columns.Add("col3", "Type")
        dgdeviceprop.Columns.Item(2).Width = 150
        dgdeviceprop.Columns.Add("col4", "Description")
        dgdeviceprop.Columns.Item(3).Width = 150


        ' Recreates dgaclprop's columns, which also empties its rows, before any rule is added to
        ' it below.
        addcolumns_to_aclgrid()

        ' Resolves deviceused to its dev_no through a parameter, with Nothing sent as an empty
        ' string; when no device matches, lngrefdevfetch stays 0 and every later query filters on
        ' reference 0.
        comm = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        comm.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        reader = comm.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            lngrefdevfetch = reader(0)
        End If
        reader.Close()

        comm = New OleDbCommand("SELECT * FROM access_list where ref_devce = " & lngrefdevfetch, con)
        reader = comm.ExecuteReader()
        While (reader.Read() = True)
            dgdeviceprop.Rows.Add()
            dgdeviceprop.Rows.Item(introwcounter).Cells(0).Value = reader(0)
            ' The used-by text depends only on the device, so every standard row gets the same
            ' string, fetched again for each row at the cost of one query.
            strusedby = fetchinboundandoutbound(lngrefdevfetch)
            dgdeviceprop.Rows.Item(introwcounter).Cells(1).Value = strusedby
            dgdeviceprop.Rows.Item(introwcounter).Cells(2).Value = "Standard"
            dgdeviceprop.Rows.Item(introwcounter).Cells(3).Value = "-"

            blntrue = reader(3)
            srcipstr = reader(1)
            dstipstr = reader(2)
            If blntrue = True Then
                strcurrpermission = "deny"
            Else
                strcurrpermission = "permit"
            End If

            dgaclprop.Rows.Add()
            dgaclprop.Rows.Item(introwcounter).Cells(0).Value = strcurrpermission
            If (srcipstr = "0.0.0.0" And dstipstr = "255.255.255.255") Then
                dgaclprop.Rows.Item(introwcounter).Cells(1).Value = "any"
            Else
                dgaclprop.Rows.Item(introwcounter).Cells(1).Value = srcipstr & " " & dstipstr
            End If
            ' Columns 2 to 5 get a dash, and the Description column at index 6 stays empty for
            ' standard rules.
            dgaclprop.Rows.Item(introwcounter).Cells(2).Value = "-"
            dgaclprop.Rows.Item(introwcounter).Cells(3).Value = "-"
            dgaclprop.Rows.Item(introwcounter).Cells(4).Value = "-"
            dgaclprop.Rows.Item(introwcounter).Cells(5).Value = "-"

            introwcounter = introwcounter + 1
        End While

        reader.Close()

        ' Passing introwcounter, the number of rows already written, makes extended rows start
        ' right after the standard ones in both grids.
        fetch_extendedacldet(lngrefdevfetch, introwcounter)

    End Sub

    ''' <summary>
    ''' Recreates the seven rule columns of dgaclprop; standard rules fill indexes 0 to 5, extended
    ''' rules 0 to 6 and named rules 0 to 3.
    ''' </summary>
    Private Sub addcolumns_to_aclgrid()
        dgaclprop.Columns.Clear()

        dgaclprop.Columns.Add("col1", "Action")
        dgaclprop.Columns.Item(0).Width = 150
        dgaclprop.Columns.Add("col2", "SourceIP/Mask")
        dgaclprop.Columns.Item(1).Width = 150
        dgaclprop.Columns.Add("col3", "destinationIP/Mask")
        dgaclprop.Columns.Item(2).Width = 150
        dgaclprop.Columns.Add("col4", "Service")
        dgaclprop.Columns.Item(3).Width = 150

        dgaclprop.Columns.Add("col5", "Log")
        dgaclprop.Columns.Item(3).Width = 150


        dgaclprop.Columns.Add("col6", "Attribute")
        dgaclprop.Columns.Item(3).Width = 150

        dgaclprop.Columns.Add("col7", "Description")
        dgaclprop.Columns.Item(3).Width = 150

    End Sub

    Private Sub fetch_extendedacldet(ByVal dev_id As Integer, ByVal i As Integer)
        Dim reader As OleDbDataReader
        Dim comm As OleDbCommand
        Dim blndeny As Boolean
        Dim blnpermit As Boolean
        Dim strpermission As String = ""
        Dim lngtmpaclno As Integer
        Dim strtmppro As String
        comm = New OleDbCommand("select * from Ext_Aclist where ref_device = " & dev_id, con)
        reader = comm.ExecuteReader()
        While (reader.Read() = True)

            ' Columns as used: 0 list number, 1 permit flag, 2 deny flag, 3 text shown as Service
            ' when both ends are any, 4 and 5 source address and wildcard, 8 and 9 destination
            ' address and wildcard, 10 and 11 destination text and port.
            lngtmpaclno = reader(0)
            blnpermit = reader(1)
            blndeny = reader(2)
            Dim strprtcl As String = reader(3)
            Dim srcip As String = reader(4)
            Dim srcwild As String = reader(5)
            Dim strsrc_prtcl As String = reader(6)
            Dim lngsrcport As Integer = reader(7)
            Dim dstip As String = reader(8)
            Dim dstwild As String = reader(9)
            Dim strdes_prtcl As String = reader(10)
            Dim desportrange As Integer = reader(11)

            ' Permit wins when both flags are set; when neither is set, strpermission keeps the
            ' previous record's word, or "" for the first record.
            If blnpermit = True Then
                strpermission = "permit"
            ElseIf blndeny = True Then
                strpermission = "deny"
            End If
            dgdeviceprop.Rows.Add()

            dgdeviceprop.Rows.Item(i).Cells(0).Value = lngtmpaclno
            strtmppro = fetchinboundandoutbound(dev_id)
            dgdeviceprop.Rows.Item(i).Cells(1).Value = strtmppro
            dgdeviceprop.Rows.Item(i).Cells(2).Value = "Extended"
            dgdeviceprop.Rows.Item(i).Cells(3).Value = "-"

            dgaclprop.Rows.Add()
            If (srcip = "0.0.0.0" And srcwild = "255.255.255.255" And dstip = "0.0.0.0" And dstwild = "255.255.255.255") Then
                dgaclprop.Rows.Item(i).Cells(0).Value = strpermission
                dgaclprop.Rows.Item(i).Cells(1).Value = "any"
                dgaclprop.Rows.Item(i).Cells(2).Value = "any"
                dgaclprop.Rows.Item(i).Cells(3).Value = strprtcl
                dgaclprop.Rows.Item(i).Cells(4).Value = "-"
                dgaclprop.Rows.Item(i).Cells(5).Value = "-"

            ElseIf (srcip = "0.0.0.0" And srcwild = "255.255.255.255" And dstwild = "0.0.0.0") Then

                ' Source any, destination a single host, so the destination shows as the bare
                ' address. The marker "UA" in column 10 yields a dash under Service; otherwise the
                ' column 10 text and the port number are joined by one space.
                If strdes_prtcl <> "UA" Then
                    dgaclprop.Rows.Item(i).Cells(0).Value = strpermission
                    dgaclprop.Rows.Item(i).Cells(1).Value = "any"
                    dgaclprop.Rows.Item(i).Cells(2).Value = dstip
                    dgaclprop.Rows.Item(i).Cells(3).Value = strdes_prtcl & " " & desportrange
                    dgaclprop.Rows.Item(i).Cells(4).Value = "-"
                    dgaclprop.Rows.Item(i).Cells(5).Value = "-"
                    dgaclprop.Rows.Item(i).Cells(6).Value = "-"

                ElseIf strdes_prtcl = "UA" Then
                    dgaclprop.Rows.Item(i).Cells(0).Value = strpermission
                    dgaclprop.Rows.Item(i).Cells(1).Value = "any"
                    dgaclprop.Rows.Item(i).Cells(2).Value = dstip
                    dgaclprop.Rows.Item(i).Cells(3).Value = "-"
                    dgaclprop.Rows.Item(i).Cells(4).Value = "-"
                    dgaclprop.Rows.Item(i).Cells(5).Value = "-"
                    dgaclprop.Rows.Item(i).Cells(6).Value = "-"
                End If

            ElseIf (dstip = "0.0.0.0" And dstwild = "255.255.255.255" And srcwild = "0.0.0.0") Then

                If strdes_prtcl <> "UA" Then
                    dgaclprop.Rows.Item(i).Cells(0).Value = strpermission
                    dgaclprop.Rows.Item(i).Cells(1).Value = srcip
                    dgaclprop.Rows.Item(i).Cells(2).Value = "any"
                    dgaclprop.Rows.Item(i).Cells(3).Value = strdes_prtcl & " " & desportrange
                    dgaclprop.Rows.Item(i).Cells(4).Value = "-"
                    dgaclprop.Rows.Item(i).Cells(5).Value = "-"
                    dgaclprop.Rows.Item(i).Cells(6).Value = "-"
                ElseIf strdes_prtcl = "UA" Then
                    dgaclprop.Rows.Item(i).Cells(0).Value = strpermission
                    dgaclprop.Rows.Item(i).Cells(1).Value = srcip
                    dgaclprop.Rows.Item(i).Cells(2).Value = "any"
                    dgaclprop.Rows.Item(i).Cells(3).Value = "-"
                    dgaclprop.Rows.Item(i).Cells(4).Value = "-"
                    dgaclprop.Rows.Item(i).Cells(5).Value = "-"
                    dgaclprop.Rows.Item(i).Cells(6).Value = "-"
                End If

            ElseIf (dstip = "0.0.0.0" And dstwild = "255.255.255.255" And Not (srcwild = "0.0.0.0")) Then

                If strdes_prtcl <> "UA" Then
                    dgaclprop.Rows.Item(i).Cells(0).Value = strpermission
                    dgaclprop.Rows.Item(i).Cells(1).Value = srcip & " " & srcwild
                    dgaclprop.Rows.Item(i).Cells(2).Value = "any"
                    dgaclprop.Rows.Item(i).Cells(3).Value = strdes_prtcl & " " & desportrange
                    dgaclprop.Rows.Item(i).Cells(4).Value = "-"
                    dgaclprop.Rows.Item(i).Cells(5).Value = "-"
                    dgaclprop.Rows.Item(i).Cells(6).Value = "-"
                ElseIf strdes_prtcl = "UA" Then
                    dgaclprop.Rows.Item(i).Cells(0).Value = strpermission
                    dgaclprop.Rows.Item(i).Cells(1).Value = srcip & " " & srcwild
                    dgaclprop.Rows.Item(i).Cells(2).Value = "any"
                    dgaclprop.Rows.Item(i).Cells(3).Value = "-"
                    dgaclprop.Rows.Item(i).Cells(4).Value = "-"
                    dgaclprop.Rows.Item(i).Cells(5).Value = "-"
                    dgaclprop.Rows.Item(i).Cells(6).Value = "-"
                End If

            ElseIf strdes_prtcl <> "UA" Then
                dgaclprop.Rows.Item(i).Cells(0).Value = strpermission
                dgaclprop.Rows.Item(i).Cells(1).Value = srcip & " " & srcwild
                dgaclprop.Rows.Item(i).Cells(2).Value = dstip & " " & dstwild
                dgaclprop.Rows.Item(i).Cells(3).Value = strdes_prtcl & " " & desportrange
                dgaclprop.Rows.Item(i).Cells(4).Value = "-"
                dgaclprop.Rows.Item(i).Cells(5).Value = "-"
                dgaclprop.Rows.Item(i).Cells(6).Value = "-"
            ElseIf strdes_prtcl = "UA" Then
                dgaclprop.Rows.Item(i).Cells(0).Value = strpermission
                dgaclprop.Rows.Item(i).Cells(1).Value = srcip & " " & srcwild
                dgaclprop.Rows.Item(i).Cells(2).Value = dstip & " " & dstwild
                dgaclprop.Rows.Item(i).Cells(3).Value = "-"
                dgaclprop.Rows.Item(i).Cells(4).Value = "-"
                dgaclprop.Rows.Item(i).Cells(5).Value = "-"
                dgaclprop.Rows.Item(i).Cells(6).Value = "-"
            End If

            ' Advancing i puts the next record on the next row of both grids.
            i = i + 1
        End While

        reader.Close()
        ' Hands on the next free row index so named lists follow the extended ones.
        fetch_namedacldet(dev_id, i)
    End Sub

    ''' <summary>
    ''' Appends the named lists: one summary row in dgdeviceprop from the first Namd_Aclist record
    ''' of the device, then one dgaclprop row per Namd_Aclist_Det record, all starting at index i.
    ''' After the first detail row, later ones go only into dgaclprop, so from there on the two
    ''' grids no longer pair row by row.
    ''' </summary>
    Private Sub fetch_namedacldet(ByVal dev_id As Integer, ByVal i As Integer)
        Dim lngaclnumber As Integer
        Dim strname As String
        Dim strperm As String
        Dim blnpermit As Boolean
        Dim blndeny As Boolean
        Dim comm As OleDbCommand
        Dim strsrcip As String
        Dim strdstip As String
        Dim dstwild As String
        Dim strproc As String
        Dim strsrcportop As String
        Dim strdstporop As String
        Dim strdstport As String
        Dim strcmmnt As String
        Dim reader As OleDbDataReader
        Dim strusedby As String = ""

        Dim strinboundinterface As String
        Dim stroutboundinterface As String
        ' Starting values give the used-by text and the permission a defined value even when no
        ' record is read.
        strsrcip = ""
        strperm = ""
        stroutboundinterface = ""
        strinboundinterface = ""

        comm = New OleDbCommand("select * from Namd_Aclist where ref_dev =" & dev_id, con)
        reader = comm.ExecuteReader()

        ' Only the first record is read, however many the device has.
        If reader.HasRows = True Then

            reader.Read()
            strname = reader(0)
            stroutboundinterface = reader(1)
            strinboundinterface = reader(2)
            ' Columns 1 and 2 hold the marker "UA" where the list is not applied in that
            ' direction; both applied appends column 0, one direction appends column 4, and
            ' neither appends "-". The result starts with a space, e.g. " -".
            If stroutboundinterface <> "UA" And strinboundinterface <> "UA" Then
                strusedby = strusedby & " " & reader(0) & " both inbound and outbound"
            ElseIf stroutboundinterface <> "UA" And strinboundinterface = "UA" Then
                strusedby = strusedby & " " & reader(4) & " outbound"
            ElseIf stroutboundinterface = "UA" And strinboundinterface <> "UA" Then
                strusedby = strusedby & " " & reader(4) & " inbound"
            ElseIf stroutboundinterface = "UA" And strinboundinterface = "UA" Then
                strusedby = strusedby & " " & "-"
            End If
            dgdeviceprop.Rows.Add()
            dgdeviceprop.Rows.Item(i).Cells(0).Value = strname
            dgdeviceprop.Rows.Item(i).Cells(1).Value = strusedby
            dgdeviceprop.Rows.Item(i).Cells(2).Value = "Named Access-List"
            dgdeviceprop.Rows.Item(i).Cells(3).Value = "-"

        End If

        reader.Close()

        comm = New OleDbCommand("select * from Namd_Aclist_Det where ref_dev = " & dev_id, con)
        reader = comm.ExecuteReader()
        While (reader.Read() = True)
            ' Columns 0 and 1 are the permit and deny flags; permit wins when both are set, and
            ' with neither set the previous word stays.
            blnpermit = reader(0)
            blndeny = reader(1)
            lngaclnumber = reader(0)
            strcmmnt = reader(2)
            strsrcip = reader(3)
            Dim strsrcwild As String = reader(4)
            strproc = reader(5)
            strsrcportop = reader(6)
            strdstip = reader(7)
            dstwild = reader(8)
            strdstporop = reader(9)
            strdstport = reader(10)
            If blnpermit = True Then
                strperm = "permit"
            ElseIf blndeny = True Then
                strperm = "deny"
            End If

            dgaclprop.Rows.Add()
            dgaclprop.Rows.Item(i).Cells(0).Value = strperm
            ' Only both ends any collapses to "any"/"any"; otherwise the source address is shown
            ' alone and the destination with its wildcard. Column 2 goes under Service either way.
            If (strsrcip = "0.0.0.0" And strsrcwild = "255.255.255.255" And strdstip = "0.0.0.0" And dstwild = "255.255.255.255") Then
                dgaclprop.Rows.Item(i).Cells(1).Value = "any"
                dgaclprop.Rows.Item(i).Cells(2).Value = "any"
                dgaclprop.Rows.Item(i).Cells(3).Value = strcmmnt
            Else
                dgaclprop.Rows.Item(i).Cells(1).Value = strsrcip
                dgaclprop.Rows.Item(i).Cells(2).Value = strdstip & " " & dstwild
                dgaclprop.Rows.Item(i).Cells(3).Value = strcmmnt
            End If

            ' Each detail record moves to the next dgaclprop row.
            i = i + 1
        End While

        reader.Close()

    End Sub

    ''' <summary>
    ''' Builds the used-by text from every interface record of the device in riptbl, where an ACL
    ''' number of -1 means none in that direction. Each record appends a space and its interface
    ''' name with the direction, or "-" when both are -1; e.g. records (Ethernet0, 101, -1) and
    ''' (Ethernet1, -1, -1) give " Ethernet0 inbound -". The numbers are tested only against -1, so
    ''' every list of a device gets the same text, and a device with no records gets "".
    ''' </summary>
    Private Function fetchinboundandoutbound(ByVal devid As Integer) As String
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim ipininacl As Integer
        Dim ipoutinacl As Integer
        Dim strusedby As String = ""

        comm = New OleDbCommand("select int_name,in_acl_num,out_acl_num from " & riptbl & " where ref=" & devid, con)
        reader = comm.ExecuteReader()
        While (reader.Read() = True)
            ipininacl = reader(1)
            ipoutinacl = reader(2)

            If ipininacl <> -1 And ipoutinacl <> -1 Then

                strusedby = strusedby & " " & reader(0) & " both inbound and outbound"
            ElseIf ipininacl <> -1 And ipoutinacl = -1 Then
                strusedby = strusedby & " " & reader(0) & " inbound"
            ElseIf ipininacl = -1 And ipoutinacl <> -1 Then
                strusedby = strusedby & " " & reader(0) & " outbound"
            ElseIf ipininacl = -1 And ipoutinacl = -1 Then
                strusedby = strusedby & " " & "-"
            End If
        End While
        reader.Close()

        fetchinboundandoutbound = strusedby
    End Function
    ''' <summary>
    ''' Lays out four account columns and fills one row from the stored user name, password,
    ''' privilege level and the fixed view "None"; a second, empty row is appended after it.
    ''' </summary>
    Private Sub populate_grid_foruseraccounts()
        dgdeviceprop.Rows.Clear()
        dgdeviceprop.Columns.Clear()

        dgdeviceprop.Columns.Add("col1", "UserName")
        dgdeviceprop.Columns.Item(0).Width = 150

        dgdeviceprop.Columns.Add("col2", "Password")
        dgdeviceprop.Columns.Item(1).Width = 150

        dgdeviceprop.Columns.Add("col3", "PrivilegeLevel")
        dgdeviceprop.Columns.Item(2).Width = 150

        dgdeviceprop.Columns.Add("col4", "ViewName")
        dgdeviceprop.Columns.Item(3).Width = 150

        dgdeviceprop.Rows.Add()
        dgdeviceprop.Rows.Item(0).Cells(0).Value = fetch_username()
        dgdeviceprop.Rows.Item(0).Cells(1).Value = fetch_secret_password()
        dgdeviceprop.Rows.Item(0).Cells(2).Value = fetch_privilegelevel()
        dgdeviceprop.Rows.Item(0).Cells(3).Value = "None"
        dgdeviceprop.Rows.Add()
    End Sub

    ''' <summary>
    ''' The engine keeps one password for the lines "vty 0 4" ("nill" when none is set), so the grid
    ''' shows one row.
    ''' </summary>
    Private Sub populate_grid_forvtylines()
        Dim strvtypass As String = fetch_vtypass()
        dgdeviceprop.Rows.Clear()
        dgdeviceprop.Columns.Clear()

        ' Columns are rebuilt on each call, so Activated can refresh without duplicating them.
        dgdeviceprop.Columns.Add("col1", "Line")
        dgdeviceprop.Columns.Item(0).Width = 150

        dgdeviceprop.Columns.Add("col2", "Password")
        dgdeviceprop.Columns.Item(1).Width = 150

        dgdeviceprop.Rows.Add()
        dgdeviceprop.Rows.Item(0).Cells(0).Value = "vty 0 4"
        dgdeviceprop.Rows.Item(0).Cells(1).Value = IIf(strvtypass = "nill", "None", strvtypass)
    End Sub
    ''' <summary>
    ''' Reads the 'linevty_pass' row of the variables table, which holds one column per device, and
    ''' returns the value in the column whose name matches deviceused, ignoring case. Only the first
    ''' row is examined; no row or no matching column returns "".
    ''' </summary>
    Private Function fetch_vtypass() As String
        Dim datatbl As New DataTable
        Dim da As OleDbDataAdapter
        Dim strpassword As String = ""

        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'linevty_pass' ", con)
        da.Fill(datatbl)

        For Each dr As DataRow In datatbl.Rows

            For Each dc As DataColumn In datatbl.Columns
                ' Example: with columns Config_Variable, R1 and R2, deviceused "r1" selects R1
                ' because CompareMethod.Text ignores case.
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    strpassword = dr(dc)
                    Exit For
                End If
            Next
            ' This exit stops after the first row even when no column matched.
            Exit For
        Next

        datatbl.Rows.Clear()
        fetch_vtypass = strpassword
    End Function

    ''' <summary>
    ''' Writes three numbered rows (host name, banner, enable secret) into columns 0 to 2 of the
    ''' grid. Unlike the other modes it clears only rows, so it depends on the grid already having
    ''' at least three columns. Each row is added before the previous one is filled, so rows 0 to 2
    ''' all exist when their values are written.
    ''' </summary>
    Private Sub populate_grid_fordeviceprop()
        Dim strhostname As String = ""
        Dim strnewbanner As String = ""

        dgdeviceprop.Rows.Clear()
        dgdeviceprop.Rows.Add()

        dgdeviceprop.Rows.Item(0).Cells(0).Value = "1"
        dgdeviceprop.Rows.Item(0).Cells(1).Value = "Host Name"
        dgdeviceprop.Rows.Add()
        strhostname = fetch_devicehostname()

        dgdeviceprop.Rows.Item(0).Cells(2).Value = strhostname

        dgdeviceprop.Rows.Item(1).Cells(0).Value = "2"
        dgdeviceprop.Rows.Item(1).Cells(1).Value = "Banner"
        dgdeviceprop.Rows.Add()

        strnewbanner = fetch_bannername()


        dgdeviceprop.Rows.Item(1).Cells(2).Value = strnewbanner

        dgdeviceprop.Rows.Item(2).Cells(0).Value = "3"
        dgdeviceprop.Rows.Item(2).Cells(1).Value = "Enable Secret Password"
        ' The enable secret comes from the same 'user_pass' row that the account view shows as its
        ' password.
        dgdeviceprop.Rows.Item(2).Cells(2).Value = fetch_secret_password()

    End Sub

    ''' <summary>
    ''' Renames the first three existing columns, appends two MPLS columns, then fills rows through
    ''' fetch_mplsdet. Only Load calls it; Activated calls fetch_mplsdet alone, so the two columns
    ''' are added once.
    ''' </summary>
    Private Sub populategridfor_mpls()
        Dim rowcounter As Integer = 0

        dgdeviceprop.Columns(0).HeaderText = "Sr. No."
        dgdeviceprop.Columns(1).HeaderText = "Device Name"
        dgdeviceprop.Columns(2).HeaderText = "Interface Name"

        Dim colmplsen As New DataGridViewTextBoxColumn
        colmplsen.HeaderText = "MPLS enable"
        dgdeviceprop.Columns.Add(colmplsen)
        dgdeviceprop.Columns(3).Width = 125

        Dim colmplsprot As New DataGridViewTextBoxColumn
        colmplsprot.HeaderText = "MPLS Protocol"
        dgdeviceprop.Columns.Add(colmplsprot)
        dgdeviceprop.Columns(4).Width = 125

        fetch_mplsdet()
    End Sub

    ''' <summary>
    ''' Lists each non-loopback interface of the device from MPLS_prot_det with its enable flag
    ''' (column 2) and its protocol (column 3, with DBNull shown as empty). Row 0 is first seeded
    ''' with "1" and the device name. Each qualifying record then adds a row and fills the row at
    ''' rowcounter, one behind, so the last row added stays blank. With no qualifying records, only
    ''' the seed row shows.
    ''' </summary>
    Private Sub fetch_mplsdet()
        Dim reader As OleDbDataReader
        Dim rowcounter As Integer
        Dim blnmplsenable As Boolean
        Dim strmplsenable As String
        Dim mpls_data As String = ""
        Dim lngdevrefnumdevtable As Integer

        dgdeviceprop.Rows.Clear()
        dgdeviceprop.Rows.Add()
        dgdeviceprop.Rows.Item(rowcounter).Cells(0).Value = "1"
        dgdeviceprop.Rows.Item(rowcounter).Cells(1).Value = deviceused

        ' An unknown device name yields 0, so the query below then matches dev_num 0.
        lngdevrefnumdevtable = functoret_devnumfrom_routdevtable(deviceused)

        Dim comm As New OleDbCommand("select * from MPLS_prot_det where dev_num=" & lngdevrefnumdevtable, con)
        reader = comm.ExecuteReader()

        While reader.Read()
            mpls_data = reader(1)
            Dim retstr As String = mpls_data
            ' The interface text passes through functocheck_waninterfaces before display, while
            ' the loopback test below uses the raw text.
            retstr = functocheck_waninterfaces(retstr)

            ' InStr on the upper-cased text makes the test case-insensitive, e.g. "Loopback0" and
            ' "loopback1" are both skipped; a skipped record leaves rowcounter unchanged, so no
            ' gap appears.
            If InStr(UCase(mpls_data), "LOOPBACK") = 0 Then
                dgdeviceprop.Rows.Add()

                ' Numbering is 1-based, so the record filling row 0 shows 1.
                dgdeviceprop.Rows.Item(rowcounter).Cells(0).Value = rowcounter + 1
                dgdeviceprop.Rows.Item(rowcounter).Cells(1).Value = deviceused
                dgdeviceprop.Rows.Item(rowcounter).Cells(2).Value = retstr

                blnmplsenable = reader(2)
                If blnmplsenable = True Then

                    strmplsenable = "Enabled"
                Else
                    strmplsenable = "Not enabled"
                End If

                dgdeviceprop.Rows.Item(rowcounter).Cells(3).Value = strmplsenable
                dgdeviceprop.Rows.Item(rowcounter).Cells(4).Value = IIf(IsDBNull(reader(3)), "", reader(3))
                rowcounter = rowcounter + 1
            End If
        End While

        reader.Close()
    End Sub

    ''' <summary>
    ''' Same lookup as fetch_vtypass, on the 'user_pass' row.
    ''' </summary>
    Private Function fetch_secret_password() As String
        Dim datatbl As New DataTable
        Dim da As OleDbDataAdapter
        Dim strpassword As String = ""

        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'user_pass' ", con)
        da.Fill(datatbl)

        For Each dr As DataRow In datatbl.Rows

            For Each dc As DataColumn In datatbl.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    strpassword = dr(dc)
                    Exit For
                End If
            Next
            Exit For
        Next

        datatbl.Rows.Clear()
        fetch_secret_password = strpassword
    End Function

    ''' <summary>
    ''' Same lookup as fetch_vtypass, on the 'user_name' row.
    ''' </summary>
    Private Function fetch_username() As String
        Dim datatbl As New DataTable
        Dim da As OleDbDataAdapter
        Dim strtmpret = ""

        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'user_name' ", con)
        da.Fill(datatbl)

        For Each dr As DataRow In datatbl.Rows

            For Each dc As DataColumn In datatbl.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    strtmpret = dr(dc)
                    Exit For
                End If
            Next
            Exit For
        Next

        datatbl.Rows.Clear()
        fetch_username = strtmpret
    End Function

    ''' <summary>
    ''' Same lookup as fetch_vtypass, on the 'hostname' row.
    ''' </summary>
    Private Function fetch_devicehostname() As String
        Dim datatbl As New DataTable
        Dim da As OleDbDataAdapter
        Dim strhostname As String = ""

        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        da.Fill(datatbl)

        For Each dr As DataRow In datatbl.Rows

            For Each dc As DataColumn In datatbl.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    strhostname = dr(dc)
                    Exit For
                End If
            Next
            Exit For
        Next

        datatbl.Rows.Clear()
        fetch_devicehostname = strhostname
    End Function

    ''' <summary>
    ''' Same lookup as fetch_vtypass, on the 'banner' row.
    ''' </summary>
    Private Function fetch_bannername() As String
        Dim datatbl As New DataTable
        Dim da As OleDbDataAdapter
        Dim strbanner = ""

        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'banner' ", con)
        da.Fill(datatbl)

        For Each dr As DataRow In datatbl.Rows

            For Each dc As DataColumn In datatbl.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    strbanner = dr(dc)
                    Exit For
                End If
            Next
            Exit For
        Next

        datatbl.Rows.Clear()
        fetch_bannername = strbanner
    End Function
    ''' <summary>
    ''' Requires a selected row, then opens the editor for the mode: frmdevproperties for "ro" and
    ''' "mpls", frmadduseraccount for "ua". The "vty" and "acl" modes do nothing after the check,
    ''' and the row index is used only to require a selection.
    ''' </summary>
    Private Sub butedit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butedit.Click

        ' Rows.Count is 0 only when no rows were added for the current mode.
        If dgdeviceprop.Rows.Count = 0 Then
            MsgBox("Interface lis not found", , "CYDEVEX")
            Exit Sub
        End If

        Dim j As Integer
        Dim rowindex As Integer = -1

        ' Scans from the top and takes the first selected row; rowindex -1 means none is selected.
        For j = 0 To dgdeviceprop.Rows.Count - 1
            If dgdeviceprop.Rows.Item(j).Selected = True Then
                rowindex = j
                Exit For
            End If
        Next
        If rowindex = -1 Then
            MsgBox("Please select a row for editing device properties", , "CYDEVEX")
            Exit Sub
        End If

        If StrComp(strtemptext, "ro") = 0 Or StrComp(strtemptext, "mpls") = 0 Then
            ' Setting blnbutendis True makes FormClosing reject user closes and makes Activated
            ' skip its button setup; nothing in this form sets it back to False.
            blnbutendis = True
            butadd.Enabled = False
            butedit.Enabled = False
            Dim frmdevprop As New frmdevproperties
            frmdevprop.Show()

        ElseIf StrComp(strtemptext, "ua") = 0 Then
            blnbutendis = True
            butadd.Enabled = False
            butedit.Enabled = False
            Dim frmua As New frmadduseraccount
            frmua.Show()

        End If

    End Sub

    ''' <summary>
    ''' Reads column 8 of the first aaaservtbl record of the device; DBNull or no record gives 0.
    ''' The Integer is returned as text, e.g. 15 becomes "15".
    ''' </summary>
    Private Function fetch_privilegelevel() As String

        Dim comm As OleDbCommand
        Dim lngdevnum As Integer
        Dim reader As OleDbDataReader
        Dim strprivlevel As String = ""
        Dim ulnginpiflevel As Integer

        lngdevnum = functoret_devnumfrom_routdevtable(deviceused)

        comm = New OleDbCommand("select * from aaaservtbl where dev_no=" & lngdevnum, con)
        reader = comm.ExecuteReader()

        If reader.HasRows = True Then

            reader.Read()

            ulnginpiflevel = IIf(IsDBNull(reader(8)), 0, reader(8))

        End If

        reader.Close()

        fetch_privilegelevel = ulnginpiflevel

    End Function

    ''' <summary>
    ''' Returns column 0 of the first rdevtble record whose dev_name equals rout_dev, or 0 when none
    ''' matches. The name goes in as a parameter, with Nothing sent as "".
    ''' </summary>
    Private Function functoret_devnumfrom_routdevtable(ByVal rout_dev As String) As Integer
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim retvallong As Integer

        comm = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        comm.Parameters.AddWithValue("@dev_name", If(rout_dev, ""))
        reader = comm.ExecuteReader()

        If reader.HasRows Then
            reader.Read()
            retvallong = reader(0)
        End If

        reader.Close()

        functoret_devnumfrom_routdevtable = retvallong
    End Function

    ''' <summary>
    ''' In "ua" mode opens the account form and locks the buttons as butedit does; in "acl" mode
    ''' opens the rule form and disposes this form. Other modes do nothing.
    ''' </summary>
    Private Sub butadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butadd.Click

        If StrComp(strtemptext, "ua") = 0 Then
            blnbutendis = True
            butadd.Enabled = False
            butedit.Enabled = False
            Dim frmua As New frmadduseraccount
            frmua.Show()
        ElseIf StrComp(strtemptext, "acl") = 0 Then
            Dim frmacl As New frmaclrule
            frmacl.Show()
            Me.Dispose()
        End If
    End Sub


    ''' <summary>
    ''' Runs whenever the form gains focus, including the first show after Load and the return from
    ''' a child form, and rebuilds the grid for the mode from the database. For "mpls" it calls
    ''' fetch_mplsdet only, reusing the columns Load created.
    ''' </summary>
    Private Sub frmadditionaltask_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If StrComp(strtemptext, "ro") = 0 Then
            populate_grid_fordeviceprop()

        ElseIf StrComp(strtemptext, "ua") = 0 Then
            populate_grid_foruseraccounts()

        ElseIf StrComp(strtemptext, "vty") = 0 Then
            populate_grid_forvtylines()

        ElseIf StrComp(strtemptext, "acl") = 0 Then
            populate_grid_for_acl()

        ElseIf StrComp(strtemptext, "mpls") = 0 Then
            fetch_mplsdet()

        End If

        ' Button states are reset only while blnbutendis is False; "vty" and "acl" keep whatever
        ' Load set.
        If blnbutendis = False Then
            If StrComp(strtemptext, "mpls") = 0 Or StrComp(strtemptext, "ro") = 0 Then
                butadd.Enabled = False
                butedit.Enabled = True
                butdelete.Enabled = False

            ElseIf StrComp(strtemptext, "ua") = 0 Then
                butadd.Enabled = True
                butedit.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Checks only closes by the user, which include Me.Close in butclose. With blnbutendis False
    ''' it clears the shared blnisfrunning and lets the form close; otherwise it sets e.Cancel so
    ''' the form stays open. The local Cancel is a copy, so only the write to e.Cancel has any
    ''' effect.
    ''' </summary>
    Private Sub frmadditionaltask_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = e.Cancel
        Dim CloseReason As CloseReason = e.CloseReason
        If CloseReason = System.Windows.Forms.CloseReason.UserClosing Then

            If blnbutendis = False Then

                blnisfrunning = False
                Cancel = False
            Else
                Cancel = True
                e.Cancel = Cancel
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts with add and edit off and the compact size, then for each mode fills the grid, sets
    ''' the title label and enables buttons. Only "acl" enlarges the form and shows dgaclprop, and
    ''' butdelete changes only in the "ua" and "acl" branches.
    ''' </summary>
    Private Sub frmadditionaltask_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        butadd.Enabled = False
        butedit.Enabled = False

        Me.Size = New Size(633, 284)
        dgaclprop.Visible = False
        If StrComp(strtemptext, "ro") = 0 Then
            butedit.Enabled = True
            populate_grid_fordeviceprop()
            lbldevtext.Text = "Device Properties"
        ElseIf StrComp(strtemptext, "ua") = 0 Then
            populate_grid_foruseraccounts()
            butadd.Enabled = True
            butedit.Enabled = True
            butdelete.Enabled = True
            lbldevtext.Text = "User Accounts/View"
        ElseIf StrComp(strtemptext, "vty") = 0 Then
            populate_grid_forvtylines()
            lbldevtext.Text = "VTY"
        ElseIf StrComp(strtemptext, "acl") = 0 Then
            Me.Size = New Size(633, 516)
            populate_grid_for_acl()
            dgaclprop.Visible = True
            butadd.Enabled = True
            butedit.Enabled = False
            butdelete.Enabled = False
            lbldevtext.Text = "Access Rules"
        ElseIf StrComp(strtemptext, "mpls") = 0 Then
            butedit.Enabled = True
            populategridfor_mpls()
            lbldevtext.Text = "MPLS Properties"

        End If
    End Sub

    ''' <summary>
    ''' Goes through FormClosing, so it has no effect while blnbutendis is True.
    ''' </summary>
    Private Sub butclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butclose.Click
        Me.Close()
    End Sub
End Class
