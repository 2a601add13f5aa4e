Imports AP309
Imports Npgsql

Namespace Global.FitsLib.FitsADODB
    ''' <summary>The store database on PostgreSQL; the program holds one in goFC.</summary>
    Public Class FitsConnection
        Implements IConnection

        Public ReadOnly DBType As DBType = DBType.Postgres
        Friend ReadOnly Connection As NpgsqlConnection

        Public Sub New(ByVal psHost As String, ByVal psPort As String, ByVal psDatabase As String,
                       ByVal psUser As String, ByVal psPassword As String)
            Dim cs As New NpgsqlConnectionStringBuilder With {
                .Host = psHost, .Port = CInt(psPort), .Database = psDatabase, .Username = psUser, .Password = psPassword}
            Connection = New NpgsqlConnection(cs.ConnectionString)
            Connection.Open()
        End Sub

        ''' <summary>
        ''' Runs the SQL text as it stands: the rows it returns, or an empty record set and the number
        ''' of rows it changed in piRecAffected.
        ''' </summary>
        Public Function Execute(Optional ByVal psSQL As String = "", Optional ByRef piRecAffected As Integer = 0) As IRecordSetBase Implements IConnection.Execute
            Using cmd As New NpgsqlCommand(psSQL, Connection), reader = cmd.ExecuteReader()
                If reader.FieldCount > 0 Then Return New FitsRS(reader)
                piRecAffected = reader.RecordsAffected
                Return New FitsRS()
            End Using
        End Function

        ''' <summary>A date as the form holds it (or a Date) as a PostgreSQL date literal.</summary>
        Public Function QuotDate(ByVal pvDate As Object) As String
            Return "'" & bmBase.CVDate(pvDate).ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture) & "'"
        End Function
    End Class

    Public Module FitsDB
        Public goFC As FitsConnection
    End Module

    Public Module bmADODB
        Public vSQL As String = ""

        ''' <summary>
        ''' The description of a code of the given type (KPTYPE, FREETYPE, ...) from CODETBL: True
        ''' with the description in pvDscp when the table has one.
        ''' </summary>
        Public Function GetCodeDscp(ByVal psCodeType As String, ByVal pvCode As Object, ByRef pvDscp As Object,
                                    Optional ByVal psUnused As String = "", Optional ByVal poUnused As Object = Nothing) As Boolean
            Using cmd As New NpgsqlCommand("SELECT Dscp FROM CODETBL WHERE CodeType = @type AND CodeNo = @code", goFC.Connection)
                cmd.Parameters.AddWithValue("type", psCodeType)
                cmd.Parameters.AddWithValue("code", CStr(If(pvCode, "")))
                Dim dscp = cmd.ExecuteScalar()
                If dscp Is Nothing OrElse IsDBNull(dscp) Then Return False
                pvDscp = CStr(dscp)
                Return True
            End Using
        End Function
    End Module
End Namespace
