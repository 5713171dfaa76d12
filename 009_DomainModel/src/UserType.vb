' Enumerates two user kinds, person and company, numbered from zero.
Imports Database.Communicator

Public Enum UserType
    Person = 0
    Company = 1
End Enum
