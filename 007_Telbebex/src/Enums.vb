''' <summary>
''' Recognition outcome statuses and subscription action kinds, the latter numbered from 1.
''' </summary>
Friend Enum RecognitionStatus
    NotRecognized
    Recognized
    RecognizedAndFound
    RecognizedButNotFound
    UndefinedStatus
End Enum

Friend Enum SubscriptionActionType
    OCR = 1
    AddCompany
End Enum
