Imports System.IO

''' <summary>The start: settings, database, globals, then the main window.</summary>
Module modMain
    ''' <summary>
    ''' InitProgram must come first: the globals and goFC are set before the main window is created.
    ''' </summary>
    Public Sub Main()
        Application.EnableVisualStyles()
        InitProgram()
        Application.Run(New fmAP309)
    End Sub

    ''' <summary>Reads AP309.ini beside the program, opens goFC and sets the globals.</summary>
    Public Sub InitProgram()
        Dim cfg As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        ' The settings file and the log and error files are found beside the program, not in the
        ' working directory.
        Dim here = Path.GetDirectoryName(GetType(modMain).Assembly.Location)
        Dim iniFile = Path.Combine(here, "AP309.ini")
        If File.Exists(iniFile) Then
            For Each line In File.ReadAllLines(iniFile)
                Dim eq = line.IndexOf("="c)
                ' Lines beginning with ';', lines with no '=', and lines with a leading '=' are
                ' skipped; "Port = 5433" stores Port as "5433", and a repeated key keeps its last
                ' value.
                If eq > 0 AndAlso Not line.StartsWith(";") Then cfg(line.Substring(0, eq).Trim()) = line.Substring(eq + 1).Trim()
            Next
        End If
        ' A key that is present but empty gives "", not the default.
        Dim setting = Function(key As String, def As String) If(cfg.ContainsKey(key), cfg(key), def)
        gStoreID = setting("StoreID", "")
        gUserID = setting("UserID", "")
        ' Calendar and AmtFmt default to their current values, so without the ini they stay
        ' unchanged; gOPDate below uses the calendar read here.
        gCalendar = setting("Calendar", gCalendar)
        gAmtFmt = setting("AmtFmt", gAmtFmt)
        gLOGFile = Path.Combine(here, setting("LogFile", "AP309.log"))
        gERRFile = Path.Combine(here, setting("ErrFile", "AP309.err"))
        gOPDate = FormatFS(Today, gCalendar)
        goFC = New FitsConnection(setting("Host", "localhost"), setting("Port", "5432"), setting("Database", "ap309"),
                                  setting("User", "ap309"), setting("Password", "ap309"))
    End Sub
End Module
