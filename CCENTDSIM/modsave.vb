Module modsave
    ''' <summary>
    ''' Running transcript of the configuration lines typed on each device, one
    ''' "device prompt command" line each, emptied when a lab starts.
    ''' </summary>
    Public strconsoleres1 As String = ""
    ''' <summary>
    ''' Set when a loaded configuration carried a startup-config, so that the host rebuilds the
    ''' stored running and startup texts.
    ''' </summary>
    Public blnfncopy As Boolean

    ''' <summary>
    ''' Turns a stored WAN name "WAN Slot slot/typeport" into the IOS name "typeslot/port",
    ''' keeping a ".sub" suffix, so "WAN Slot 0/serial1.2" gives "serial0/1.2". Any other name is
    ''' returned unchanged.
    ''' </summary>
    Public Function functocheck_waninterfaces(ByVal strintname As String) As String
        If InStr(UCase(strintname), "WAN SLOT") = 0 Then Return strintname
        Dim arysplit() As String = Split(strintname, "/")
        If UBound(arysplit) < 1 Then Return strintname
        Dim strslot As String = Trim(Mid(Trim(arysplit(0)), 9))
        Dim strtypeport As String = arysplit(1)
        Dim intpos As Integer = 1
        Do While intpos <= Len(strtypeport) AndAlso Not IsNumeric(Mid(strtypeport, intpos, 1))
            intpos = intpos + 1
        Loop
        Return Left(strtypeport, intpos - 1) & strslot & "/" & Mid(strtypeport, intpos)
    End Function
End Module
