Imports System.Web.Services

Imports Configurations
Imports Operations
Imports Operations.GridView

Public Class GridViewConfiguration
    Inherits System.Web.Services.WebService

    <WebMethod()> _
    Public Function getColumnsToBeDisplayed() As String
        ' The parameterless constructor skips the cache, so each call reads the database through
        ' Load. It throws if StoreConfigurations is empty.
        Dim _Configuration As New ECommerceConfiguration()

        Dim _userData As New UserData()
        _Configuration.Load(_userData.userDatabase)
        Return _Configuration.Columns

    End Function

End Class
