''' <summary>
''' Runs SQL, returning a record set and the affected-row count by reference.
''' </summary>
Public Interface IConnection
    Function Execute(Optional ByVal psSQL As String = "", _
                     Optional ByRef piRecAffected As Integer = 0) _
                     As AP309.IRecordSetBase
End Interface
