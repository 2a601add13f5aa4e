''' <summary>
''' Form operating modes, numbered from AddNew at zero to Init at five.
''' </summary>
Public Enum FormMode
    AddNew = 0
    Update
    [Delete]
    Browse
    [Print]
    Init
End Enum
