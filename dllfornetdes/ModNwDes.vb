' Holds module-wide state that the forms share, such as the open database connection, the device
' and interface being worked on and flags for the connection in progress. It also has helpers for
' opening that connection, building short random strings, formatting field values for SQL text and
' resizing images. procto_accdatabase must run before any code that uses con, and gstrpath must
' already name the folder that holds commandsbackup.mdb.
Imports System.Drawing.Image
Imports System.Data.OleDb

Module ModNwDes
    Public gstrpath As String

    Public con As OleDbConnection


    Public devicenet, ipassign_dev As String
    Public from_rem_con As Boolean
    Public rem_int_sel As String

    Public ln As Integer, interfaces_selected(10) As String, endcon, concancel As Boolean
    Public selinterface As String
    Public frominterface As String, fromdevice As String, from_conntype, to_conntype, condev As String
    Public new_connection As Boolean
    Public int_cat As String
    Public drag_device_cat As String
    Public frame_connection As Boolean

    Public booldoinvoke As Boolean
    Public seldevcat As String
    'connection to the mdb file

    ''' <summary>
    ''' procedure to open a database connection
    ''' object already dimensioned
    ''' </summary>
    Public Sub procto_accdatabase()
        Try

            ' The database file is found in the gstrpath folder, so an empty or wrong path makes
            ' Open fail.
            con = New OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & gstrpath & "/commandsbackup.mdb;Persist Security Info=True;Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER")
            con.Open()
        Catch ex As Exception

            ' Rethrows so the caller sees the failure, which leaves con created but not open.
            Throw

        End Try

    End Sub

    ''' <summary>
    ''' function to generate a random mac address
    ''' </summary>
    Public Function CreateMacAddr() As String
        Dim mac As String = ""
        Dim i As Integer
        Randomize()
        ' Two passes each add one letter and one digit, giving four characters such as "c5a2".
        For i = 0 To 1
            mac = mac & AtoF() & zerotoNine()
        Next i
        Return mac
    End Function
    ''' <summary>
    ''' function to return random characters
    ''' </summary>
    Public Function AtoF() As String
        ' Mod 6 on the scaled random value and Int give 0 to 5, so the result is "a" to "f".
        Return Chr(97 + Int(Rnd() * 862150000 Mod 6))
    End Function
    ''' <summary>
    ''' function to return random numbers(0 - 9)
    ''' </summary>
    Public Function zerotoNine() As String
        ' Mod 10 and Int give 0 to 9, so the result is a digit from "0" to "9".
        Return Chr(48 + Int(Rnd() * 862150000 Mod 10))
    End Function

    Public Function configstr(ByVal fldval As Object, ByVal fldtype As String) As Object
        Try
            ' Any other type name, or a failed conversion, leaves the result as Nothing.
            Select Case fldtype
                Case "System.String"
                    ' Wraps the text in single quotes so it can be pasted into SQL text as a
                    ' literal.
                    configstr = "'" & fldval & "'"
                Case "System.Int32"
                    configstr = Val(fldval)
                Case "System.Boolean"
                    configstr = CBool(fldval)


            End Select
        Catch ex As Exception

            configstr = Nothing

        End Try
    End Function
    ''' <summary>
    ''' scaling images so as to fit the frame
    ''' </summary>
    Public Function ScaleImage(ByVal OldImage As Image, ByVal TargetHeight As Integer, ByVal TargetWidth As Integer) As Image

        Dim XNew, YNew As Integer

        ' XNew is the height and YNew the width; fitting the target height comes first.
        XNew = TargetHeight
        YNew = XNew / OldImage.Height * OldImage.Width

        ' For example, a 200 wide by 100 high image with target 50 high and 80 wide gives width
        ' 100, which is too wide, so it becomes 80 wide by 40 high.
        If YNew > TargetWidth Then
            YNew = TargetWidth
            XNew = YNew / OldImage.Width * OldImage.Height
        End If

        Return New Bitmap(OldImage, YNew, XNew)

    End Function

End Module
