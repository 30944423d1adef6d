''' <summary>
''' Font size of the report text, in points.
''' </summary>
Public Enum FontSize As Integer
    Ten = 10
End Enum
