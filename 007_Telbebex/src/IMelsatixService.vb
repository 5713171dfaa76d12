''' <summary>
''' User account contract: validity, company ID, UID, subscription plan and remaining action count
''' appear both as settable properties and through matching Get functions, alongside GetLastFile and
''' ReduceRemainingActionCountOfUser, which takes an Integer count.
''' </summary>
Public Interface IMelsatixService

    Property IsValid As Boolean
    Property CompanyID As String
    Property UID As String
    Property SubscriptionPlan As String
    Property RemainingActionCount As Integer

    Function GetLastFile() As LastFileDto
    Function IsUserValid() As Boolean
    Function GetCompanyID() As String
    Function GetUserID() As String
    Function GetRemainingActionCountOfUser() As Integer
    Function GetSubscriptionPlan() As String
    Sub ReduceRemainingActionCountOfUser(ByVal count As Integer)

End Interface
