Imports System.Data.OleDb

Partial Public Class frmciscocp
    Inherits System.Windows.Forms.Form

    Private Sub IPv6info_fromfile(ByVal fname As String)
        Dim fsr As System.IO.StreamReader ' The variable for storing the text file stream
        Dim ocmd As OleDbCommand
        Dim odr As OleDbDataReader
        Dim i, j, loc As Integer
        Dim ft As String = ""
        Dim fl As String = ""
        Dim reccnt As Integer
        Dim fldtype() As String
        Dim recline As String
        Dim values As String = ""
        Dim temp As String

        If System.IO.File.Exists(fname) Then
            Dim fst As New System.IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read)
            fsr = New IO.StreamReader(fst)
            Do While (fsr.Peek <> -1)
                recline = fsr.ReadLine
                recline = Trim(recline)
                If recline = "IPV6-Information" Then
                    GoTo processline
                End If
            Loop
processline:
            ocmd = New OleDbCommand("select * from IPV_Info", con)
            odr = ocmd.ExecuteReader
            odr.Read()
            reccnt = odr.FieldCount - 1
            ReDim fldtype(reccnt)
            For i = 0 To reccnt
                ft = ft & odr.GetName(i) & ","
                fldtype(i) = odr.GetFieldType(i).ToString
            Next i
            odr.Close()
            ft = Microsoft.VisualBasic.Left(ft, Len(ft) - 1)
            j = 0
            ocmd = New OleDbCommand("delete * from IPV_Info", con)
            ocmd.ExecuteNonQuery()
            Do While (fsr.Peek <> -1)

                recline = fsr.ReadLine
                recline = Trim(recline)

                If recline = "DHCP-Information" Then 'found dhcp info
                    Exit Do
                End If

                loc = InStr(recline, "EOR")
                'if not able to identify the syntex then prepares fft field and fl field and enters the record into the table
                If loc = 1 Then
                    values = Microsoft.VisualBasic.Left(values, Len(values) - 1)

                    fl = "insert into IPv_Info(" & ft & ") values(" & values & ")"
                    ocmd = New OleDbCommand(fl, con)
                    ocmd.ExecuteNonQuery()
                    values = ""
                    j = 0
                Else
                    'in case of syntex match then reads the record and forms the value variable
                    temp = configstr(recline, fldtype(j))
                    values = values & temp & ","
                    j = j + 1
                End If
            Loop
            fsr.Close()
        End If
    End Sub

    Private Sub DHCPinfo_fromfile(ByVal fname As String)

        Dim fsr As System.IO.StreamReader ' The variable for storing the text file stream
        Dim ocmd As OleDbCommand
        Dim odr As OleDbDataReader
        Dim i, j, loc As Integer
        Dim ft As String = ""
        Dim fl As String = ""
        Dim reccnt As Integer
        Dim fldtype() As String
        Dim recline As String
        Dim values As String = ""
        Dim temp As String


        If System.IO.File.Exists(fname) Then

            Dim fst As New System.IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read)
            fsr = New IO.StreamReader(fst)
            Do While (fsr.Peek <> -1)
                recline = fsr.ReadLine
                recline = Trim(recline)
                If recline = "DHCP-Information" Then
                    GoTo processline
                End If
            Loop
processline:
            ocmd = New OleDbCommand("select * from dhcp_info_tbl", con)
            ocmd.ExecuteNonQuery()
            odr = ocmd.ExecuteReader
            odr.Read()
            reccnt = odr.FieldCount - 1
            ReDim fldtype(reccnt)
            For i = 0 To reccnt
                ft = ft & odr.GetName(i) & ","
                fldtype(i) = odr.GetFieldType(i).ToString
            Next i
            odr.Close()
            ft = Microsoft.VisualBasic.Left(ft, Len(ft) - 1)
            j = 0

            ocmd = New OleDbCommand("delete * from dhcp_info_tbl", con)
            ocmd.ExecuteNonQuery()

            Do While (fsr.Peek <> -1)

                recline = fsr.ReadLine
                recline = Trim(recline)

                If recline = "<bgp information>" Then
                    Exit Do
                End If

                loc = InStr(recline, "EOR")
                'if not able to identify the syntex then prepares fft field and fl field and enters the record into the table
                If loc = 1 Then
                    values = Microsoft.VisualBasic.Left(values, Len(values) - 1)
                    fl = "insert into dhcp_info_tbl(" & ft & ") values(" & values & ")"
                    ocmd = New OleDbCommand(fl, con)
                    ocmd.ExecuteNonQuery()

                    values = ""
                    j = 0
                Else
                    'in case of syntex match then reads the record and forms the value variable
                    temp = configstr(recline, fldtype(j))
                    values = values & temp & ","
                    j = j + 1
                End If
            Loop

            fsr.Close()

        End If
    End Sub

    Private Sub bgpinfo_fromfile(ByVal fname As String)
        Dim fsr As System.IO.StreamReader ' The variable for storing the text file stream

        Dim ocmd As OleDbCommand
        Dim odr As OleDbDataReader
        Dim i, j, devloc As Integer
        Dim ft As String
        Dim recline As String
        Dim values As String = ""
        Dim fl As String = ""
        Dim reccnt As Integer
        Dim fldtype() As String
        Dim temp As String
        Dim devrec As String
        Dim dno As String

        values = ""
        dno = ""
        devrec = ""

        If System.IO.File.Exists(fname) Then

            Dim fst As New System.IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read)
            fsr = New IO.StreamReader(fst)

            Do While (fsr.Peek <> -1)
                recline = fsr.ReadLine
                recline = Trim(recline)
                If recline = "<bgp information>" Then
                    GoTo processline
                End If
            Loop

processline:

            'if the syntex of the following function matches then proceeds with reading all other records and enters in the table before returning to the original function
            dno = ""
            ft = ""

            ocmd = New OleDbCommand("select * from " & bgpiptbl & " ", con)
            odr = ocmd.ExecuteReader
            odr.Read()
            reccnt = odr.FieldCount - 1
            ReDim fldtype(reccnt)

            For i = 0 To reccnt
                ft = ft & odr.GetName(i) & ","
                fldtype(i) = odr.GetFieldType(i).ToString
            Next i

            odr.Close()

            ft = Microsoft.VisualBasic.Left(ft, Len(ft) - 1)

            j = 0

            Do While (fsr.Peek <> -1)

                recline = fsr.ReadLine
                recline = Trim(recline)

                If recline = "BGPneg-Information" And Trim(values) <> "" Then
                    values = Microsoft.VisualBasic.Left(values, Len(values) - 1)
                    fl = "insert into " & bgpiptbl & "(" & ft & ") values(" & values & ")"
                    ocmd = New OleDbCommand(fl, con)
                    ocmd.ExecuteNonQuery()
                    values = ""
                    j = 0
                    Exit Do
                End If
                If recline = "BGPneg-Information" Then
                    Exit Do
                End If

                devloc = InStr(recline, "<R") Or InStr(recline, "<PC") Or InStr(recline, "<SW") Or InStr(recline, "<WS") Or InStr(recline, "<2950")

                If devloc = 0 Then
                    devloc = InStr(recline, "<")
                    If devloc > 0 Then
                        If Trim(values) <> "" Then
                            values = Microsoft.VisualBasic.Left(values, Len(values) - 1)
                            fl = "insert into " & bgpiptbl & "(" & ft & ") values(" & values & ")"
                            ocmd = New OleDbCommand(fl, con)
                            ocmd.ExecuteNonQuery()
                            j = 0
                            devrec = Microsoft.VisualBasic.Mid(recline, 2, 1) + ","
                            dno = devrec
                            dno = Microsoft.VisualBasic.Left(dno, Len(dno) - 1)
                            values = ""
                        Else
                            devrec = Microsoft.VisualBasic.Mid(recline, 2, 1) + ","
                            dno = devrec
                            dno = Microsoft.VisualBasic.Left(dno, Len(dno) - 1)
                        End If
                    Else
                        temp = configstr(recline, fldtype(j))
                        values = values & temp & ","
                        j = j + 1
                    End If
                Else
                    ocmd = New OleDbCommand("select * from " & bgpdevtbl & " where dev_no = " & dno & " ", con)

                    odr = ocmd.ExecuteReader()
                    recline = Microsoft.VisualBasic.Left(recline, Len(recline) - 1)
                    recline = Microsoft.VisualBasic.Right(recline, Len(recline) - 1)
                    devrec = devrec & "'" & Replace(recline, "'", "''") & "'"

                    If Not odr.HasRows Then
                        odr.Read()
                        ocmd = New OleDbCommand("INSERT INTO " & bgpdevtbl & " (dev_no,dev_name) VALUES (" & devrec & ")", con)
                        ocmd.ExecuteNonQuery()
                        devrec = ""
                    End If

                End If
            Loop
            odr.Close()
            fsr.Close()
        End If

    End Sub

    Private Sub bgpneginfo_fromfile(ByVal fname As String)

        Dim fsr As System.IO.StreamReader ' The variable for storing the text file stream
        Dim ocmd As OleDbCommand
        Dim odr As OleDbDataReader
        Dim i, j, loc As Integer
        Dim ft As String = ""
        Dim fl As String = ""
        Dim reccnt As Integer
        Dim fldtype() As String
        Dim recline As String
        Dim values As String = ""
        Dim temp As String


        If System.IO.File.Exists(fname) Then

            Dim fst As New System.IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read)
            fsr = New IO.StreamReader(fst)
            'Block of statement to skip to the next page if it finds a syntex "BGPneg-Information" 
            Do While (fsr.Peek <> -1)
                recline = fsr.ReadLine
                recline = Trim(recline)
                If recline = "BGPneg-Information" Then
                    GoTo processline
                End If
            Loop
processline:
            'if the syntex of the previous function matches then proceeds with reading all other records and enters in the table before returning to the original function
            ocmd = New OleDbCommand("select * from bgp_negtbl", con)
            odr = ocmd.ExecuteReader
            odr.Read()
            reccnt = odr.FieldCount - 1
            ReDim fldtype(reccnt)
            For i = 0 To reccnt
                ft = ft & odr.GetName(i) & ","
                fldtype(i) = odr.GetFieldType(i).ToString
            Next i
            odr.Close()
            ft = Microsoft.VisualBasic.Left(ft, Len(ft) - 1)
            j = 0
            ocmd = New OleDbCommand("delete * from bgp_negtbl", con)
            ocmd.ExecuteNonQuery()
            Do While (fsr.Peek <> -1)

                recline = fsr.ReadLine
                recline = Trim(recline)

                If recline = "route_redist_information" Then
                    Exit Do
                End If

                loc = InStr(recline, "EOR")

                'if not able to identify the syntex then prepares fft field and fl field and enters the record into the table

                If loc = 1 Then
                    values = Microsoft.VisualBasic.Left(values, Len(values) - 1)
                    fl = "insert into bgp_negtbl(" & ft & ") values(" & values & ")"
                    ocmd = New OleDbCommand(fl, con)
                    ocmd.ExecuteNonQuery()
                    values = ""
                    j = 0
                Else
                    'in case of syntex match then reads the record and forms the value variable
                    temp = configstr(recline, fldtype(j))
                    values = values & temp & ","
                    j = j + 1
                End If
            Loop

            fsr.Close()

        End If
    End Sub

    Private Sub routeredistinfo_fromfile(ByVal fname As String)

        Dim fsr As System.IO.StreamReader ' The variable for storing the text file stream
        Dim ocmd As OleDbCommand
        Dim odr As OleDbDataReader
        Dim i, j, loc As Integer
        Dim ft As String = ""
        Dim fl As String = ""
        Dim reccnt As Integer
        Dim fldtype() As String
        Dim recline As String
        Dim values As String = ""
        Dim temp As String


        If System.IO.File.Exists(fname) Then

            Dim fst As New System.IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read)
            fsr = New IO.StreamReader(fst)
            'Block of statement to skip to the next page if it finds syntex of route_redist_information
            Do While (fsr.Peek <> -1)
                recline = fsr.ReadLine
                recline = Trim(recline)
                If recline = "route_redist_information" Then
                    GoTo processline
                End If
            Loop
processline:
            'if the syntex of the previous function matches then proceeds with reading all other records and enters in the table before returning to the original function
            ocmd = New OleDbCommand("select * from redist_tbl", con)
            odr = ocmd.ExecuteReader
            odr.Read()
            reccnt = odr.FieldCount - 1
            ReDim fldtype(reccnt)
            For i = 0 To reccnt
                ft = ft & odr.GetName(i) & ","
                fldtype(i) = odr.GetFieldType(i).ToString
            Next i
            odr.Close()
            ft = Microsoft.VisualBasic.Left(ft, Len(ft) - 1)
            j = 0

            ocmd = New OleDbCommand("delete * from redist_tbl", con)
            ocmd.ExecuteNonQuery()

            Do While (fsr.Peek <> -1)

                recline = fsr.ReadLine
                recline = Trim(recline)

                If recline = "device_coordinates" Then
                    Exit Do
                End If

                loc = InStr(recline, "EOR")

                'if not able to identify the syntex then prepares fft field and fl field and enters the record into the table

                If loc = 1 Then
                    values = Microsoft.VisualBasic.Left(values, Len(values) - 1)
                    fl = "insert into redist_tbl(" & ft & ") values(" & values & ")"
                    ocmd = New OleDbCommand(fl, con)
                    ocmd.ExecuteNonQuery()
                    values = ""
                    j = 0
                Else
                    'in case of syntex match then reads the record and forms the value variable
                    temp = configstr(recline, fldtype(j))
                    values = values & temp & ","
                    j = j + 1
                End If
            Loop
            fsr.Close()
        End If
    End Sub

    Private Sub devcoordinates_fromconfigfile(ByVal fname As String)

        Dim fsr As System.IO.StreamReader ' The variable for storing the text file stream
        Dim ocmd As OleDbCommand
        Dim odr As OleDbDataReader
        Dim i, j, loc As Integer
        Dim ft As String = ""
        Dim fl As String = ""
        Dim reccnt As Integer
        Dim fldtype() As String
        Dim recline As String
        Dim values As String = ""
        Dim temp As String

        If System.IO.File.Exists(fname) Then

            Dim fst As New System.IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read)
            fsr = New IO.StreamReader(fst)
            'Block of statement to skip to the next page if it finds a syntex of device_coordinates
            Do While (fsr.Peek <> -1)
                recline = fsr.ReadLine
                recline = Trim(recline)
                If recline = "device_coordinates" Then
                    GoTo processline
                End If
            Loop
processline:
            'if the syntex of the previous function matches then proceeds with reading all other records and enters in the table before returning to the original function
            ocmd = New OleDbCommand("select * from devicenames", con)
            odr = ocmd.ExecuteReader
            odr.Read()
            reccnt = odr.FieldCount - 1
            ReDim fldtype(reccnt)
            For i = 0 To reccnt
                ft = ft & odr.GetName(i) & ","
                fldtype(i) = odr.GetFieldType(i).ToString
            Next i
            odr.Close()
            ft = Microsoft.VisualBasic.Left(ft, Len(ft) - 1)
            j = 0

            ocmd = New OleDbCommand("delete * from devicenames", con)
            ocmd.ExecuteNonQuery()

            Do While (fsr.Peek <> -1)

                recline = fsr.ReadLine
                recline = Trim(recline)

                If recline = "eigrp_asnum" Then
                    Exit Do
                End If

                loc = InStr(recline, "EOR")

                'if not able to identify the syntex then prepares fft field and fl field and enters the record into the table

                If loc = 1 Then
                    values = Microsoft.VisualBasic.Left(values, Len(values) - 1)
                    fl = "insert into devicenames(" & ft & ") values(" & values & ")"
                    ocmd = New OleDbCommand(fl, con)
                    ocmd.ExecuteNonQuery()
                    values = ""
                    j = 0
                Else
                    'in case of syntex match then reads the record and forms the value variable
                    temp = configstr(recline, fldtype(j))
                    values = values & temp & ","
                    j = j + 1
                End If
            Loop
            fsr.Close()
        End If
        'Checks if coorinate value exists and assigns the gblnopenexp to true if coordinate vales exists else assigns to false
        ocmd = New OleDbCommand("select * from devicenames", con)
        odr = ocmd.ExecuteReader
        If Not odr.HasRows Then
            gblnopenexp = False
        Else
            gblnopenexp = True
        End If
        odr.Close()
    End Sub

    Private Sub eigrpasnum_fromfile(ByVal fname As String)

        Dim fsr As System.IO.StreamReader ' The variable for storing the text file stream
        Dim ocmd As OleDbCommand
        Dim odr As OleDbDataReader
        Dim i, j, loc As Integer
        Dim ft As String = ""
        Dim fl As String = ""
        Dim reccnt As Integer
        Dim fldtype() As String
        Dim recline As String
        Dim values As String = ""
        Dim temp As String


        If System.IO.File.Exists(fname) Then

            Dim fst As New System.IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read)
            fsr = New IO.StreamReader(fst)
            'if it finds the syntext eigrp_asnum then assigns the next page to it
            Do While (fsr.Peek <> -1)
                recline = fsr.ReadLine
                recline = Trim(recline)

                If recline = "eigrp_asnum" Then
                    GoTo processline
                End If
            Loop
processline:
            'if the syntext of eigrp_asnum matches then following function executes and reads all the record and get stored in the table and returns to the original function
            ocmd = New OleDbCommand("select * from eigrp_asnum", con)
            odr = ocmd.ExecuteReader
            odr.Read()
            reccnt = odr.FieldCount - 1
            ReDim fldtype(reccnt)
            For i = 0 To reccnt
                ft = ft & odr.GetName(i) & ","
                fldtype(i) = odr.GetFieldType(i).ToString
            Next i
            odr.Close()
            ft = Microsoft.VisualBasic.Left(ft, Len(ft) - 1)
            j = 0

            ocmd = New OleDbCommand("delete * from eigrp_asnum", con)
            ocmd.ExecuteNonQuery()

            Do While (fsr.Peek <> -1)

                recline = fsr.ReadLine
                recline = Trim(recline)

                If recline = "dev_conntype" Then
                    Exit Do
                End If

                loc = InStr(recline, "EOR")

                'if not able to identify the syntex then prepares fft field and fl field and enters the record into the table

                If loc = 1 Then
                    values = Microsoft.VisualBasic.Left(values, Len(values) - 1)
                    fl = "insert into eigrp_asnum(" & ft & ") values(" & values & ")"
                    ocmd = New OleDbCommand(fl, con)
                    ocmd.ExecuteNonQuery()
                    values = ""
                    j = 0
                Else
                    'in case of syntex match then reads the record and forms the value variable
                    temp = configstr(recline, fldtype(j))
                    values = values & temp & ","
                    j = j + 1
                End If
            Loop
            fsr.Close()
        End If
    End Sub

    Private Sub deviceconntype_fromfile(ByVal fname As String)

        Dim fsr As System.IO.StreamReader ' The variable for storing the text file stream
        Dim ocmd As OleDbCommand
        Dim odr As OleDbDataReader
        Dim i, j, loc As Integer
        Dim ft As String = ""
        Dim fl As String = ""
        Dim reccnt As Integer
        Dim fldtype() As String
        Dim recline As String
        Dim values As String = ""
        Dim temp As String

        If System.IO.File.Exists(fname) Then

            Dim fst As New System.IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read)
            fsr = New IO.StreamReader(fst)
            'if it finds the syntext of dev_conntype then assigns the next page to it
            Do While (fsr.Peek <> -1)
                recline = fsr.ReadLine
                recline = Trim(recline)

                If recline = "dev_conntype" Then
                    GoTo processline
                End If
            Loop
processline:
            'if the syntext of dev_conntype matches then following function executes and reads all the record and get stored in the table and returns to the original function
            ocmd = New OleDbCommand("select * from dev_conntype", con)
            odr = ocmd.ExecuteReader
            odr.Read()
            reccnt = odr.FieldCount - 1
            ReDim fldtype(reccnt)
            For i = 0 To reccnt
                ft = ft & odr.GetName(i) & ","
                fldtype(i) = odr.GetFieldType(i).ToString
            Next i
            odr.Close()
            ft = Microsoft.VisualBasic.Left(ft, Len(ft) - 1)
            j = 0

            ocmd = New OleDbCommand("delete * from dev_conntype", con)
            ocmd.ExecuteNonQuery()

            Do While (fsr.Peek <> -1)

                recline = fsr.ReadLine
                recline = Trim(recline)

                If recline = "image_coordinates" Then
                    Exit Do
                End If

                loc = InStr(recline, "EOR")

                'if not able to identify the syntex then prepares fft field and fl field and enters the record into the table

                If loc = 1 Then
                    values = Microsoft.VisualBasic.Left(values, Len(values) - 1)
                    fl = "insert into dev_conntype(" & ft & ") values(" & values & ")"
                    ocmd = New OleDbCommand(fl, con)
                    ocmd.ExecuteNonQuery()
                    values = ""
                    j = 0
                Else
                    'in case of syntex match then reads the record and forms the value variable
                    temp = configstr(recline, fldtype(j))
                    values = values & temp & ","
                    j = j + 1
                End If
            Loop
            fsr.Close()
        End If
    End Sub

    Private Sub exppathfromfile(ByVal fname As String)

        Dim fsr As System.IO.StreamReader ' The variable for storing the text file stream
        Dim recline As String = ""
        Dim loc1, loc2 As Integer

        If System.IO.File.Exists(fname) Then
            Dim fst As New System.IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read)
            fsr = New IO.StreamReader(fst)

            Do While (fsr.Peek <> -1)
                recline = fsr.ReadLine
                recline = Trim(recline)

                If recline = "image_coordinates" Then
                    GoTo processline
                End If
            Loop

processline:

            Do While (fsr.Peek <> -1)
                recline = fsr.ReadLine
                recline = Trim(recline)

                If recline = "mplsdet" Then
                    Exit Do
                End If

                expfilepath = recline

            Loop

            fsr.Close()

            loc1 = InStr(expfilepath, "labs")
            loc2 = InStr(expfilepath, "certsim")

            If loc1 > 0 Then
                expfilepath = Microsoft.VisualBasic.Mid(expfilepath, loc1)
                expfilepath = "/" & expfilepath
            End If

            If loc2 > 0 Then
                expfilepath = Microsoft.VisualBasic.Mid(expfilepath, loc2)
                expfilepath = "/" & expfilepath
            End If

        End If
    End Sub

    Private Sub mplsdetfromfile(ByVal fname As String)

        Dim fsr As System.IO.StreamReader ' The variable for storing the text file stream
        Dim ocmd As OleDbCommand
        Dim odr As OleDbDataReader
        Dim i, j, loc As Integer
        Dim ft As String = ""
        Dim fl As String = ""
        Dim reccnt As Integer
        Dim fldtype() As String
        Dim recline As String
        Dim values As String = ""
        Dim temp As String


        If System.IO.File.Exists(fname) Then

            Dim fst As New System.IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read)
            fsr = New IO.StreamReader(fst)
            'if it finds the syntext of mplsdet then assigns the next page to it
            Do While (fsr.Peek <> -1)
                recline = fsr.ReadLine
                recline = Trim(recline)

                If recline = "mplsdet" Then
                    GoTo processline
                End If
            Loop
processline:
            'if the syntext of mplsdet matches then following function executes and reads all the record and get stored in the table and returns to the original function
            ocmd = New OleDbCommand("select * from MPLS_prot_det", con)
            odr = ocmd.ExecuteReader
            odr.Read()
            reccnt = odr.FieldCount - 1
            ReDim fldtype(reccnt)
            For i = 0 To reccnt
                ft = ft & odr.GetName(i) & ","
                fldtype(i) = odr.GetFieldType(i).ToString
            Next i
            odr.Close()
            ft = Microsoft.VisualBasic.Left(ft, Len(ft) - 1)
            j = 0

            Do While (fsr.Peek <> -1)

                recline = fsr.ReadLine
                recline = Trim(recline)

                If recline = "nat pool" Then
                    Exit Do
                End If

                loc = InStr(recline, "EOR")

                'if not able to identify the syntex then prepares fft field and fl field and enters the record into the table

                If loc = 1 Then
                    values = Microsoft.VisualBasic.Left(values, Len(values) - 1)
                    fl = "insert into MPLS_prot_det(" & ft & ") values(" & values & ")"
                    ocmd = New OleDbCommand(fl, con)
                    ocmd.ExecuteNonQuery()
                    values = ""
                    j = 0
                Else
                    'in case of syntex match then reads the record and forms the value variable
                    temp = configstr(recline, fldtype(j))
                    values = values & temp & ","
                    j = j + 1
                End If
            Loop
            fsr.Close()
        End If
    End Sub

    ''' <summary>
    ''' Loads the last section, "nat pool", into nat_pool: one value a line in the table's column
    ''' order, "EOR" after each record, up to the end of the file (the way save_natpooltblinfotofile
    ''' writes it).
    ''' </summary>
    Private Sub natpool_fromfile(ByVal fname As String)

        Dim fsr As System.IO.StreamReader
        Dim ocmd As OleDbCommand
        Dim odr As OleDbDataReader
        Dim i, j As Integer
        Dim ft As String = ""
        Dim fl As String = ""
        Dim reccnt As Integer
        Dim fldtype() As String
        Dim recline As String
        Dim values As String = ""
        Dim fldvalues As New List(Of Object)

        If System.IO.File.Exists(fname) Then

            Dim fst As New System.IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read)
            fsr = New IO.StreamReader(fst)
            Do While (fsr.Peek <> -1)
                recline = Trim(fsr.ReadLine)
                If recline = "nat pool" Then Exit Do
            Loop

            ocmd = New OleDbCommand("select * from nat_pool", con)
            odr = ocmd.ExecuteReader
            odr.Read()
            reccnt = odr.FieldCount - 1
            ReDim fldtype(reccnt)
            For i = 0 To reccnt
                ft = ft & odr.GetName(i) & ","
                fldtype(i) = odr.GetFieldType(i).ToString
            Next i
            odr.Close()
            ft = Microsoft.VisualBasic.Left(ft, Len(ft) - 1)
            j = 0

            Do While (fsr.Peek <> -1)
                recline = Trim(fsr.ReadLine)
                If InStr(recline, "EOR") = 1 Then
                    values = Microsoft.VisualBasic.Left(values, Len(values) - 1)
                    fl = "insert into nat_pool(" & ft & ") values(" & values & ")"
                    ocmd = New OleDbCommand(fl, con)
                    For Each fldvalue As Object In fldvalues
                        ocmd.Parameters.AddWithValue("?", fldvalue)
                    Next
                    ocmd.ExecuteNonQuery()
                    values = ""
                    fldvalues.Clear()
                    j = 0
                Else
                    ' One ? a value, read as configstr reads it for its column's type.
                    values = values & "?,"
                    Select Case fldtype(j)
                        Case "System.Int32"
                            fldvalues.Add(CInt(Val(recline)))
                        Case "System.Boolean"
                            fldvalues.Add(CBool(recline))
                        Case Else
                            fldvalues.Add(recline)
                    End Select
                    j = j + 1
                End If
            Loop
            fsr.Close()
        End If
    End Sub
End Class
