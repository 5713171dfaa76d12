' Declares an empty class, visible only inside its assembly, with no members or base type.
Option Strict Off
Option Explicit On
Namespace WarehousePro
Friend Class DongleOutException
End Class
End Namespace
