''' <summary>
''' Contract with one parameterless GetToken call that returns an AuthenticationToken.
''' </summary>
Public Interface IAuthenticationService

    Function GetToken() As AuthenticationToken

End Interface
