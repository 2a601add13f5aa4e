''' <summary>
''' Database kinds; Unknow is zero, so an unassigned DBType value is Unknow.
''' </summary>
Public Enum DBType
    MSSQL = 1
    Access
    Postgres
    SQLite
    Oracle
    Unknow = 0
End Enum
