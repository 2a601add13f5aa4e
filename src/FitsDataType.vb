''' <summary>
''' Broad field type categories; Text is zero and so is the default.
''' </summary>
Public Enum FitsDataType
    [Text]
    [Numeric]
    [DateTime]
    Unknown
End Enum
