Imports AP309
Imports System.Data
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace Global.FitsLib.FitsADODB
    ''' <summary>
    ''' The rows that one statement returned, held in memory, read as text: rs("Name") or rs(0),
    ''' with a null read as "".
    ''' </summary>
    Public Class FitsRS
        Implements IRecordSetBase

        ''' <summary>
        ''' Column names and their .NET types are parallel lists, one entry per column. Each row
        ''' array holds that row's values in the same column order.
        ''' </summary>
        Private ReadOnly mNames As New List(Of String)
        Private ReadOnly mTypes As New List(Of Type)
        Private ReadOnly mRows As New List(Of Object())
        ''' <summary>
        ''' This is True for any statement that returned a result set, even one with zero rows. It
        ''' is False only for the empty constructor, and IsNull reports it.
        ''' </summary>
        Private ReadOnly mHasResult As Boolean
        ''' <summary>
        ''' This is the current row index. It starts at 0 and the Move methods keep it between -1
        ''' and mRows.Count, where either end counts as EOF.
        ''' </summary>
        Private mPos As Integer

        ''' <summary>The empty record set of a statement that returns no rows.</summary>
        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Reads the whole reader into memory before returning, so the records stay readable after
        ''' Execute disposes the reader.
        ''' </summary>
        Friend Sub New(ByVal reader As IDataReader)
            mHasResult = True
            For i = 0 To reader.FieldCount - 1
                mNames.Add(reader.GetName(i))
                mTypes.Add(reader.GetFieldType(i))
            Next
            While reader.Read()
                ' A fresh array is made for each row because GetValues fills the array it is
                ' given. Reusing one array would leave every row holding the last row's values.
                Dim values(reader.FieldCount - 1) As Object
                reader.GetValues(values)
                mRows.Add(values)
            End While
        End Sub

        ''' <summary>
        ''' Null becomes "". A Date with no time of day prints as "2016/03/08", while one at 14:05
        ''' prints as "2016/03/08 14:05:00". Other values use invariant culture, so decimals always
        ''' use ".".
        ''' </summary>
        Private Shared Function AsText(ByVal value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            If TypeOf value Is Date Then
                Dim d = CDate(value)
                Return d.ToString(If(d.TimeOfDay = TimeSpan.Zero, "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss"), CultureInfo.InvariantCulture)
            End If
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Integer) As String Implements IRecordSetBase.Item
            Get
                ' Reading a field before the first row or past the last throws here instead of
                ' returning "".
                If EOF Then Throw New InvalidOperationException("No current record.")
                Return AsText(mRows(mPos)(Index))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal FieldName As String) As String Implements IRecordSetBase.Item
            Get
                Dim i = IndexOf(FieldName)
                ' An unknown field name throws rather than reading as "", so a misspelled column
                ' fails at once.
                If i < 0 Then Throw New ArgumentException("Field not found: " & FieldName)
                Return Item(i)
            End Get
        End Property

        Public ReadOnly Property FIELDS(ByVal FieldName As String) As String
            Get
                Return Item(FieldName)
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean Implements IRecordSetBase.EOF
            Get
                ' An empty set is EOF from the start, because mPos 0 is not below Count 0.
                Return mPos < 0 OrElse mPos >= mRows.Count
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IRecordSetBase.MoveNext
            ' Stepping stops one past the last row, so repeated MoveNext calls at EOF leave mPos
            ' at Count. A MovePrevious from there lands on the last row.
            If mPos < mRows.Count Then mPos += 1
            Return Not EOF
        End Function

        Public Function MovePrevious() As Boolean Implements IRecordSetBase.MovePrevious
            If mPos >= 0 Then mPos -= 1
            Return Not EOF
        End Function

        Public Function MoveLast() As Boolean Implements IRecordSetBase.MoveLast
            ' On an empty set this gives -1, so MoveLast returns False.
            mPos = mRows.Count - 1
            Return Not EOF
        End Function

        Public Function MoveFirst() As Boolean Implements IRecordSetBase.MoveFirst
            mPos = 0
            Return Not EOF
        End Function

        Public ReadOnly Property FieldCount As Integer Implements IRecordSetBase.FieldCount
            Get
                Return mNames.Count
            End Get
        End Property

        Public ReadOnly Property DataType(ByVal Index As Integer) As FitsDataType Implements IRecordSetBase.DataType
            Get
                ' Any type not listed, such as Boolean or byte arrays, falls through to the checks
                ' below and ends as Unknown.
                Select Case Type.GetTypeCode(mTypes(Index))
                    Case TypeCode.String, TypeCode.Char
                        Return FitsDataType.Text
                    Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                         TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                        Return FitsDataType.Numeric
                    Case TypeCode.DateTime
                        Return FitsDataType.DateTime
                End Select
                ' TimeSpan and DateTimeOffset have no TypeCode of their own, so they are matched
                ' by type here.
                If mTypes(Index) Is GetType(TimeSpan) OrElse mTypes(Index) Is GetType(DateTimeOffset) Then Return FitsDataType.DateTime
                Return FitsDataType.Unknown
            End Get
        End Property

        ''' <summary>The position of a field, found without regard to case; -1 when there is none.</summary>
        Public ReadOnly Property IndexOf(ByVal psFieldName As String) As Integer Implements IRecordSetBase.IndexOf
            Get
                ' When two columns share a name, as a join can produce, only the first is ever
                ' found by name.
                Return mNames.FindIndex(Function(n) String.Equals(n, psFieldName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        ''' <summary>True when the statement returned no result set at all.</summary>
        Public ReadOnly Property IsNull As Boolean Implements IRecordSetBase.IsNull
            Get
                Return Not mHasResult
            End Get
        End Property

        Public Function WriteToFile(ByVal psFileName As String, Optional ByVal psTableName As String = "",
                                    Optional ByVal pbAppend As Boolean = False, Optional ByVal pbQuot As Boolean = True,
                                    Optional ByVal psSeparator As String = ",") As Boolean Implements IRecordSetBase.WriteToFile
            ' This overload writes with Encoding.Default.
            Return WriteToFile(psFileName, Encoding.Default, psTableName, pbAppend, pbQuot, psSeparator)
        End Function

        ''' <summary>
        ''' Writes every row, one line each. With a table name the file starts with that name and a
        ''' line of the field names. False when the file cannot be written.
        ''' </summary>
        Public Function WriteToFile(ByVal psFileName As String, ByVal pEncoding As Encoding, Optional ByVal psTableName As String = "",
                                    Optional ByVal pbAppend As Boolean = False, Optional ByVal pbQuot As Boolean = True,
                                    Optional ByVal psSeparator As String = ",") As Boolean Implements IRecordSetBase.WriteToFile
            ' The row loop below uses mPos itself as its counter so that WriteToLine reads each
            ' row. Finally restores the caller's position even when writing fails.
            Dim pos = mPos
            Try
                Using w As New StreamWriter(psFileName, pbAppend, pEncoding)
                    If psTableName <> "" Then
                        w.WriteLine(psTableName)
                        w.WriteLine(JoinLine(mNames.ToArray(), pbQuot, psSeparator))
                    End If
                    ' The loop runs over every row regardless of where the cursor stood.
                    For mPos = 0 To mRows.Count - 1
                        w.WriteLine(WriteToLine(pbQuot, psSeparator))
                    Next
                End Using
                Return True
            Catch ex As IOException
                Return False
            Catch ex As UnauthorizedAccessException
                Return False
            Finally
                mPos = pos
            End Try
        End Function

        ''' <summary>The current row's fields joined by the separator, each in double quotes when asked.</summary>
        Public Function WriteToLine(Optional ByVal pbQuot As Boolean = True, Optional ByVal psSeparator As String = ",") As String Implements IRecordSetBase.WriteToLine
            ' The current row must exist, since mRows(mPos) is read without an EOF check. Nulls
            ' and dates are rendered as in AsText.
            Return JoinLine(Array.ConvertAll(mRows(mPos), AddressOf AsText), pbQuot, psSeparator)
        End Function

        Private Shared Function JoinLine(ByVal values As String(), ByVal pbQuot As Boolean, ByVal psSeparator As String) As String
            ' Quoting doubles any inner quote, so a"b becomes "a""b". Without quoting, values are
            ' joined exactly as they are.
            If pbQuot Then values = Array.ConvertAll(values, Function(v) """" & v.Replace("""", """""") & """")
            Return String.Join(psSeparator, values)
        End Function

        Public Function WriteToCSV(ByVal psFileName As String, Optional ByVal psTableName As String = "",
                                   Optional ByVal pbAppend As Boolean = False) As Boolean Implements IRecordSetBase.WriteToCSV
            ' Always quoted and comma-separated, with Encoding.Default.
            Return WriteToFile(psFileName, psTableName, pbAppend, True, ",")
        End Function
    End Class
End Namespace
