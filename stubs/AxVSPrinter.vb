' Stand-in for the VSPrinter 8 ActiveX (AxVSPrinter8Lib.AxVSPrinter and the VSPrinter8Lib enums),
' a renderer and print device. It keeps the document that the program builds as text, one line a
' paragraph or table row (cells split on TableSep and joined by tabs), and shows that text in the
' preview window. Printing on a device is not rebuilt: Device and the layout settings are kept only.
Imports System.Text

Namespace VSPrinter8Lib
    Public Enum TextAlignSettings
        taLeftTop = 0
        taRightTop = 1
        taCenterTop = 2
        taLeftMiddle = 3
        taRightMiddle = 4
        taCenterMiddle = 5
        taLeftBottom = 6
        taRightBottom = 7
        taCenterBottom = 8
        taLeftBaseline = 9
        taRightBaseline = 10
        taCenterBaseline = 11
        taJustTop = 12
        taJustMiddle = 13
        taJustBottom = 14
        taJustBaseline = 15
    End Enum

    Public Enum TableBorderSettings
        tbNone = 0
        tbBottom = 1
        tbTop = 2
        tbAll = 7
    End Enum

    Public Enum OrientationSettings
        orPortrait = 0
        orLandscape = 1
    End Enum

    ''' <summary>The type library's constants that the program names without their enum.</summary>
    Public Module Constants
        Public Const taCenterTop As TextAlignSettings = TextAlignSettings.taCenterTop
    End Module
End Namespace

Namespace AxVSPrinter8Lib
    Public Class AxVSPrinter
        Inherits TextBox

        ' A4 paper in twips.
        Private Const A4_WIDTH As Integer = 11906
        Private Const A4_HEIGHT As Integer = 16838

        Private ReadOnly mDoc As New StringBuilder
        Private mParagraph As String = ""

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            ScrollBars = Windows.Forms.ScrollBars.Both
            WordWrap = False
        End Sub

        Public Property Device As String = ""
        Public Property DocName As String = ""
        Public Property Preview As Boolean = True
        Public Property PhysicalPage As Boolean = True
        Public Property Columns As Integer = 1
        Public Property CurrentX As Double
        Public Property CurrentY As Double
        Public Property FontName As String = ""
        Public Property FontSize As Double = 10
        Public Property FontBold As Boolean
        Public Property LineSpacing As Double = 100
        Public Property SpaceBefore As Double
        Public Property MarginLeft As Double = 1440
        Public Property MarginRight As Double = 1440
        Public Property MarginTop As Double = 1440
        Public Property MarginBottom As Double = 1440
        Public Property TableBorder As VSPrinter8Lib.TableBorderSettings
        Public Property TextAlign As VSPrinter8Lib.TextAlignSettings
        Public Property Orientation As VSPrinter8Lib.OrientationSettings
        ''' <summary>Column separator, then row separator, of the strings given to AddTable.</summary>
        Public Property TableSep As String = "|;"

        ''' <summary>Paper width in twips: A4, turned with the orientation.</summary>
        Public ReadOnly Property PaperWidth As Double
            Get
                Return If(Orientation = VSPrinter8Lib.OrientationSettings.orLandscape, A4_HEIGHT, A4_WIDTH)
            End Get
        End Property

        ''' <summary>Printable width in twips: the paper less the margins.</summary>
        Public ReadOnly Property PageWidth As Double
            Get
                Return PaperWidth - MarginLeft - MarginRight
            End Get
        End Property

        Public Sub StartDoc()
            mDoc.Clear()
            Text = ""
        End Sub

        Public Sub EndDoc()
            Text = mDoc.ToString()
        End Sub

        Public Property Paragraph As String
            Get
                Return mParagraph
            End Get
            Set(ByVal value As String)
                mParagraph = If(value, "")
                mDoc.Append(mParagraph).Append(vbCrLf)
            End Set
        End Property

        Public Sub NewPage()
            mDoc.Append(New String("="c, 40)).Append(vbCrLf)
        End Sub

        Public Sub NewColumn()
            mDoc.Append(vbCrLf)
        End Sub

        ''' <summary>
        ''' Adds a table: the header row unless the last argument asks for it only on a new page,
        ''' then the body rows.
        ''' </summary>
        Public Sub AddTable(ByVal format As String, Optional ByVal header As String = "", Optional ByVal body As String = "",
                            Optional ByVal headerShade As Object = Nothing, Optional ByVal bodyShade As Object = Nothing,
                            Optional ByVal headerOnNewPageOnly As Object = Nothing)
            Dim onlyOnNewPage = headerOnNewPageOnly IsNot Nothing AndAlso TypeOf headerOnNewPageOnly Is Boolean AndAlso CBool(headerOnNewPageOnly)
            If Not onlyOnNewPage Then AppendRows(header)
            AppendRows(body)
        End Sub

        Private Sub AppendRows(ByVal rows As String)
            If String.IsNullOrEmpty(rows) Then Return
            Dim colSep = TableSep.Substring(0, 1)
            Dim rowSep = If(TableSep.Length > 1, TableSep.Substring(1, 1), vbCr)
            Dim lines = rows.Split(New String() {rowSep}, StringSplitOptions.None)
            For i = 0 To lines.Length - 1
                If i = lines.Length - 1 AndAlso lines(i) = "" AndAlso i > 0 Then Exit For
                mDoc.Append(lines(i).Replace(colSep, vbTab)).Append(vbCrLf)
            Next
        End Sub
    End Class
End Namespace
