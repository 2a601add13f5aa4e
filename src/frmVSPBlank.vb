Imports System.Drawing.Printing
Imports C1.Win.C1FlexGrid.Classic

''' <summary>
''' The print-preview window of every report: the document in vsp, and beside it a grid copy of
''' the report's lines that AddFGLine fills.
''' </summary>
Public Class frmVSPBlank
    Inherits Form

    Public ReadOnly vsp As New AxVSPrinter8Lib.AxVSPrinter With {.Dock = DockStyle.Fill}
    Public ReadOnly fg As New C1FlexGridClassic With {.Dock = DockStyle.Bottom, .Height = 180, .FixedCols = 0}
    Public fvProgID As String = ""

    Public Sub New()
        Size = New Size(900, 700)
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(vsp)
        Controls.Add(New Splitter With {.Dock = DockStyle.Bottom})
        Controls.Add(fg)
        fg.Rows = 0
    End Sub

    ''' <summary>The report's title, shown as the window's caption.</summary>
    Public Property fvHeader As String
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            Text = value
        End Set
    End Property

    ''' <summary>Empties the grid copy and gives it piCols columns.</summary>
    Public Sub ResetPage(ByVal piCols As Integer, Optional ByVal pvUnused As Object = "")
        fg.Rows = 0
        fg.Cols = piCols
    End Sub

    ''' <summary>Adds a row to the grid copy: the line split into cells on the table's column separator.</summary>
    Public Sub AddFGLine(ByVal pvLine As Object)
        Dim s = CStr(If(pvLine, ""))
        Dim sep = vsp.TableSep
        If sep.Length > 1 AndAlso s.EndsWith(sep.Substring(1, 1)) Then s = s.Substring(0, s.Length - 1)
        Dim cells = s.Split(sep(0))
        If cells.Length > fg.Cols Then fg.Cols = cells.Length
        fg.Rows += 1
        For i = 0 To cells.Length - 1
            fg(fg.Rows - 1, i) = cells(i)
        Next
    End Sub

    ''' <summary>True only when a printer of that name is installed.</summary>
    Public Function IsPrinterInstalled(ByVal pvPrinter As Object) As Boolean
        Dim name = CStr(If(pvPrinter, ""))
        For Each p As String In PrinterSettings.InstalledPrinters
            If String.Equals(p, name, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function
End Class
