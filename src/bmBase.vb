Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports C1.Win.C1FlexGrid.Classic

''' <summary>The helpers that every report calls, and the settings the start fills in.</summary>
Public Module bmBase
    Public Const BASE_FNTSIZ As Integer = 11
    Public gCalendar As String = "yyyy/MM/dd"
    Public gAmtFmt As String = "#,##0"
    Public gUserID As String = ""
    Public gOPDate As String = ""
    Public gLOGFile As String = ""
    Public gERRFile As String = ""

    ''' <summary>The text to show; no translation table ships, so it is the text as given.</summary>
    Public Function _T(ByVal psText As String, ParamArray pvArgs() As Object) As String
        Return psText
    End Function

    ''' <summary>
    ''' A number formatted with a layout holding 0 or #, else a date or time, given as a value or as
    ''' text, with a .NET layout or a VB6 one (YYYY, DD; hh is the hour of the day, 0-23, as in VB6).
    ''' </summary>
    Public Function FormatFS(ByVal pvValue As Object, ByVal psLayout As String) As String
        If pvValue Is Nothing OrElse IsDBNull(pvValue) Then Return ""
        If psLayout.IndexOfAny("0#".ToCharArray()) >= 0 Then Return ValFS(pvValue).ToString(psLayout, CultureInfo.InvariantCulture)
        If Not TypeOf pvValue Is Date AndAlso CStr(pvValue).Trim() = "" Then Return ""
        Return CVDate(pvValue).ToString(psLayout.Replace("Y", "y").Replace("D", "d").Replace("h", "H"), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The number in a value or text (thousands commas allowed); 0 for empty or null.</summary>
    Public Function ValFS(ByVal pvValue As Object) As Double
        If pvValue Is Nothing OrElse IsDBNull(pvValue) Then Return 0
        If TypeOf pvValue Is Double OrElse TypeOf pvValue Is Decimal OrElse TypeOf pvValue Is Integer OrElse
           TypeOf pvValue Is Long OrElse TypeOf pvValue Is Single OrElse TypeOf pvValue Is Short Then Return Convert.ToDouble(pvValue)
        Dim s = CStr(pvValue).Replace(",", "").Trim()
        Dim d As Double
        If Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
        Return Val(s)
    End Function

    ''' <summary>A SQL string literal with its quotes doubled; the flag leaves the literal as it is.</summary>
    Public Function QuotStr(ByVal pvText As Object, Optional ByVal pbFlag As Boolean = False) As String
        Return "'" & CStr(If(pvText, "")).Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' A date typed in the calendar layout back to a Date: a year of up to three digits is a
    ''' Republic-of-China year (105/3/8 is 2016-03-08); other text is read as Gregorian. An unset
    ''' value (Nothing) is the empty date, as CDate(Nothing) gives.
    ''' </summary>
    Public Function CVDate(ByVal pvDate As Object) As Date
        If pvDate Is Nothing Then Return Nothing
        If TypeOf pvDate Is Date Then Return CDate(pvDate)
        Dim s = CStr(pvDate).Trim()
        Dim m = Regex.Match(s, "^(\d{1,3})[/.-](\d{1,2})[/.-](\d{1,2})$")
        If m.Success Then Return New Date(CInt(m.Groups(1).Value) + 1911, CInt(m.Groups(2).Value), CInt(m.Groups(3).Value))
        Return Date.Parse(s, CultureInfo.InvariantCulture)
    End Function

    Public Function LeftFS(ByVal pvText As Object, ByVal piLen As Integer) As String
        Return Strings.Left(CStr(If(pvText, "")), piLen)
    End Function

    Public Function RightFS(ByVal pvText As Object, ByVal piLen As Integer) As String
        Return Strings.Right(CStr(If(pvText, "")), piLen)
    End Function

    ''' <summary>The text set right in piLen places (its right end when it is longer).</summary>
    Public Function FixLenRight(ByVal pvText As Object, ByVal piLen As Integer) As String
        Return Strings.Right(Space(piLen) & CStr(If(pvText, "")), piLen)
    End Function

    ''' <summary>The weekday as 一 ... 日.</summary>
    Public Function CWeekDay(ByVal pvDate As Object) As String
        Return "日一二三四五六".Substring(CVDate(pvDate).DayOfWeek, 1)
    End Function

    Public Function FileExists(ByVal psFile As String) As Boolean
        Return File.Exists(psFile)
    End Function

    Public Sub DoEvents()
        Application.DoEvents()
    End Sub

    Private Function Stamp() As String
        Return Now.ToString("yyyy/MM/dd HH:mm:ss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Writes the current error with the procedure to the error file and tells the user.</summary>
    Public Sub ErrorProc(ByVal psProc As String)
        Dim sMsg = psProc & ": " & Err.Number & " " & Err.Description
        Try
            File.AppendAllText(gERRFile, Stamp() & " " & sMsg & vbCrLf, Encoding.Default)
        Catch ex As Exception
            sMsg &= vbCrLf & ex.Message
        End Try
        frmMsg.ShowMsg(sMsg, _T("錯誤"), False)
    End Sub

    ''' <summary>Appends a time-stamped line to the log file.</summary>
    Public Sub WriteLog(ByVal psText As String)
        File.AppendAllText(gLOGFile, Stamp() & " " & psText & vbCrLf, Encoding.Default)
    End Sub

    ''' <summary>Shows the text in the label; the last argument changes nothing.</summary>
    Public Sub DisplblMsg(ByVal plbl As Label, ByVal psMsg As String, Optional ByVal piMode As Integer = 0)
        plbl.Text = psMsg
    End Sub

    ''' <summary>Shows a text file for reading.</summary>
    Public Sub OpenTxtFile(ByVal psFile As String)
        frmMsg.ShowMsg(File.ReadAllText(psFile, Encoding.Default), psFile, False)
    End Sub

    ''' <summary>The window's title and its program-ID label.</summary>
    Public Sub initCaption(ByVal pForm As Form, ByVal pbDebug As Boolean)
        pForm.Text = App.Title
        For Each c In pForm.Controls.Find("lblProgID", True)
            c.Text = App.EXEName
        Next
    End Sub

    ''' <summary>
    ''' Sets the grid's columns and header row from bar-separated captions; a leading ^, &lt; or &gt;
    ''' centres, left- or right-aligns the caption.
    ''' </summary>
    Public Sub FGSetHeader(ByVal fg As C1FlexGridClassic, ByVal psHeader As String)
        Dim caps = psHeader.Split("|"c)
        fg.Cols = caps.Length
        If fg.Rows < 1 Then fg.Rows = 1
        For i = 0 To caps.Length - 1
            Dim cap = caps(i)
            Dim align = "<^>".IndexOf(cap.Substring(0, Math.Min(1, cap.Length)))
            If cap <> "" AndAlso align >= 0 Then
                fg.Cell(CellPropertySettings.flexcpAlignment, 0, i) = CType(align * 3 + 1, AlignmentSettings)
                cap = cap.Substring(1)
            End If
            fg(0, i) = cap
        Next
    End Sub

    ''' <summary>Adds a row per record of the query below the grid's rows, field i in column i.</summary>
    Public Sub FGLoad(ByVal fg As C1FlexGridClassic, ByVal psSQL As String)
        Dim rs As FitsRS = goFC.Execute(psSQL)
        Do Until rs.EOF
            fg.Rows += 1
            For i = 0 To Math.Min(rs.FieldCount, fg.Cols) - 1
                fg(fg.Rows - 1, i) = rs(i)
            Next
            rs.MoveNext()
        Loop
    End Sub
End Module

Public Module bmBK3
    Public gStoreID As String = ""
End Module
