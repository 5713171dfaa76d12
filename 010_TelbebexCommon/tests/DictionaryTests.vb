Imports Telbebex.Resources
Imports Xunit

Namespace Resources

    Public Class DictionaryTests

        <Fact>
        Public Sub KnownKeyGivesItsTextAndUnknownKeyGivesTheKey()
            Assert.Equal("Warning", Dictionary.GetResource("strWarning"))
            ' PrintCenter passes every document name through GetResource; a name that is no key stays.
            Assert.Equal("My own invoice layout", Dictionary.GetResource("My own invoice layout"))
        End Sub

    End Class

End Namespace
