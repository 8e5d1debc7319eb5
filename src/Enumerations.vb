''' <summary>
''' Defines value display choices, label placement for the progress form, and which field a search
''' matches on.
''' </summary>
Public Enum DisplayMode
    DISPLAY_ALL = 1
    DISPLAY_CODE = 2
    DISPLAY_DESCRIPTION = 3
    DISPLAY_DESCRIPTION_CODE = 4
End Enum

Public Enum EnumLabelAlignment
    Right = 0
    Bottom = 1
End Enum

Public Enum eSearchField
    ID = 1
    Code = 2
    Description = 3
End Enum
