Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports System.Threading

''' <summary>What a modal window that a click opened showed.</summary>
Public Class Shown
    Public Form As Form
    Public Caption As String
    ''' <summary>The preview's grid rows (AddFGLine) with cells joined by "#", or a message's text.</summary>
    Public Rows As New List(Of String)
    ''' <summary>The preview's document text.</summary>
    Public Doc As String = ""
End Class

''' <summary>
''' Runs the program the way its start does, on one UI thread: creates the schema's tables, inserts
''' a test's rows, opens the main window, clicks, and records each modal window, closing it.
''' </summary>
Public Module Harness
    Private ReadOnly mWork As New BlockingCollection(Of Action)
    Private mStarted As Boolean
    ''' <summary>The test build's folder, which holds the program's shipped files.</summary>
    Public ReadOnly Here As String = Path.GetDirectoryName(GetType(Harness).Assembly.Location)

    ''' <summary>Runs f on the UI thread and returns its result; an exception comes back to the test.</summary>
    Public Function OnUI(Of T)(ByVal f As Func(Of T)) As T
        If Not mStarted Then
            mStarted = True
            Dim th As New Thread(Sub()
                                     For Each a In mWork.GetConsumingEnumerable()
                                         a()
                                     Next
                                 End Sub) With {.IsBackground = True}
            th.SetApartmentState(ApartmentState.STA)
            th.Start()
        End If
        Dim result As T = Nothing
        Dim err As Exception = Nothing
        Using done As New ManualResetEventSlim
            mWork.Add(Sub()
                          Try
                              result = f()
                          Catch ex As Exception
                              err = ex
                          End Try
                          done.Set()
                      End Sub)
            done.Wait()
        End Using
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
        Return result
    End Function

    Public Sub OnUI(ByVal a As Action)
        OnUI(Function()
                 a()
                 Return True
             End Function)
    End Sub

    ''' <summary>The start's settings and connection, then the schema's tables anew and the given rows.</summary>
    Public Sub ResetDb(ParamArray psInserts() As String)
        OnUI(Function()
                 If goFC Is Nothing Then
                     modMain.InitProgram()
                     ' AP309_TEST_DB points the tests at a database of their own.
                     Dim db = Environment.GetEnvironmentVariable("AP309_TEST_DB")
                     If db <> "" Then goFC = New FitsConnection("localhost", "5432", db, "ap309", "ap309")
                     SaveSetting("AP7", "KP", "CPrinter", "PDF")
                 End If
                 goFC.Execute(File.ReadAllText(Path.Combine(Here, "AP309.sql")))
                 For Each s In psInserts
                     goFC.Execute(s)
                 Next
                 Return True
             End Function)
    End Sub

    ''' <summary>Opens the main window as the start does, shown, with the date range given.</summary>
    Public Function StartWindow(Optional ByVal psDateB As String = "", Optional ByVal psDateE As String = "") As fmAP309
        Return OnUI(Function()
                        Dim f As New fmAP309
                        f.Show()
                        If psDateB <> "" Then f.txtDateB.Text = psDateB
                        If psDateE <> "" Then f.txtDateE.Text = psDateE
                        Return f
                    End Function)
    End Function

    ''' <summary>
    ''' Clicks the button (on the tab that holds it, also through a panel) and returns each modal
    ''' window it opened; onShown may act on one (and return True when it closed it); the others
    ''' are closed.
    ''' </summary>
    Public Function Click(ByVal btn As Button, Optional ByVal onShown As Func(Of Form, Boolean) = Nothing) As List(Of Shown)
        Return OnUI(Function() Watch(Sub()
                                         Dim c As Control = btn.Parent
                                         While c IsNot Nothing AndAlso Not TypeOf c Is TabPage
                                             c = c.Parent
                                         End While
                                         Dim page = TryCast(c, TabPage)
                                         If page IsNot Nothing Then CType(page.Parent, TabControl).SelectedTab = page
                                         btn.PerformClick()
                                     End Sub, onShown))
    End Function

    ''' <summary>Runs an action on the UI thread, recording and closing each modal window it opens.</summary>
    Public Function Watch(ByVal act As Action, Optional ByVal onShown As Func(Of Form, Boolean) = Nothing) As List(Of Shown)
        Dim seen As New List(Of Shown)
        Dim tmr As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 For Each f In Application.OpenForms.Cast(Of Form).ToList()
                                     If Not f.Modal OrElse Not f.Visible OrElse seen.Any(Function(x) x.Form Is f) Then Continue For
                                     seen.Add(Capture(f))
                                     If onShown Is Nothing OrElse Not onShown(f) Then f.Close()
                                 Next
                             End Sub
        tmr.Start()
        Try
            act()
        Finally
            tmr.Stop()
            tmr.Dispose()
        End Try
        Return seen
    End Function

    Private Function Capture(ByVal f As Form) As Shown
        Dim s As New Shown With {.Form = f, .Caption = f.Text}
        Dim p = TryCast(f, frmVSPBlank)
        If p IsNot Nothing Then
            s.Doc = p.vsp.Text
            For r = 0 To p.fg.Rows - 1
                Dim cells As New List(Of String)
                For c = 0 To p.fg.Cols - 1
                    cells.Add(CStr(If(p.fg(r, c), "")))
                Next
                s.Rows.Add(String.Join("#", cells).TrimEnd("#"c))
            Next
        ElseIf TypeOf f Is frmMsg Then
            s.Rows.Add(CType(f, frmMsg).txtMsg.Text)
        Else
            ' A MsgBox: its text is held by the message box form itself.
            Dim fld = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If fld IsNot Nothing Then s.Rows.Add(CStr(fld.GetValue(f)))
        End If
        Return s
    End Function

    ''' <summary>The single preview window among those shown.</summary>
    Public Function Preview(ByVal shown As List(Of Shown)) As Shown
        Return Assert.Single(shown.Where(Function(s) TypeOf s.Form Is frmVSPBlank))
    End Function
End Module
