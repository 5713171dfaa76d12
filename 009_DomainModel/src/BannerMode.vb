' Enumerates two banner display modes, numbered from one.
Imports Tools

Public Enum BannerMode
    Standart = 1
    Large = 2
End Enum
