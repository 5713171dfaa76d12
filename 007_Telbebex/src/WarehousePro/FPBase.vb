' Declares an empty class with no modifier, so it is Friend by default.
Option Strict Off
Option Explicit On

Namespace WarehousePro
Class FPBase
End Class
End Namespace
