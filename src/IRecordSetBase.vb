' Defines a cursor over query rows. Callers step through the rows with the Move methods, check
' EOF, and read the current row's fields as strings. FieldCount, DataType and IndexOf describe the
' fields. Rows can be exported as delimited text, with optional quoting, separator, encoding and
' append.
Imports System.Text

Public Interface IRecordSetBase
    ''' <summary>
    ''' Both indexers are Default and differ only by key type, so rs(0) reads by position and
    ''' rs("Name") reads by field name.
    ''' </summary>
    Default ReadOnly Property Item(ByVal Index As Integer) As String
    Default ReadOnly Property Item(ByVal FieldName As String) As String
    ReadOnly Property EOF() As Boolean

    Function MoveNext() As Boolean
    Function MovePrevious() As Boolean
    Function MoveLast() As Boolean
    Function MoveFirst() As Boolean

    ReadOnly Property FieldCount() As Integer
    ReadOnly Property DataType(ByVal Index As Integer) As AP309.FitsDataType
    ReadOnly Property IndexOf(ByVal psFieldName As String) As Integer
    ReadOnly Property IsNull() As Boolean

    Function WriteToFile(ByVal psFileName As String, _
                         Optional ByVal psTableName As String = "", _
                         Optional ByVal pbAppend As Boolean = False, _
                         Optional ByVal pbQuot As Boolean = True, _
                         Optional ByVal psSeparator As String = ",") _
                         As Boolean

    ''' <summary>
    ''' Same as the overload above, but the caller passes the text encoding explicitly.
    ''' </summary>
    Function WriteToFile(ByVal psFileName As String, _
                         ByVal pEncoding As Encoding, _
                         Optional ByVal psTableName As String = "", _
                         Optional ByVal pbAppend As Boolean = False, _
                         Optional ByVal pbQuot As Boolean = True, _
                         Optional ByVal psSeparator As String = ",") _
                         As Boolean
    ''' <summary>
    ''' Returns the delimited text as a string instead of writing a file.
    ''' </summary>
    Function WriteToLine(Optional ByVal pbQuot As Boolean = True, _
                         Optional ByVal psSeparator As String = ",") _
                         As String
    Function WriteToCSV(ByVal psFileName As String, _
                         Optional ByVal psTableName As String = "", _
                         Optional ByVal pbAppend As Boolean = False) _
                         As Boolean
End Interface
