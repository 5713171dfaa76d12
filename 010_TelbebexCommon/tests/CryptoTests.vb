Imports Telbebex.Common
Imports Xunit

Namespace Common

    Public Class CryptoTests

        <Fact>
        Public Sub EncryptedSettingDecryptsBack()
            ' OperationsForm writes the connection settings through EncryptText; users' passwords are
            ' compared in their encrypted form, so one text always gives one cipher text.
            Dim secret As String = "127.0.0.1;telbebex;парола"
            Dim encrypted As String = Crypto.EncryptText(secret)
            Assert.NotEqual(secret, encrypted)
            Assert.Equal(encrypted, Crypto.EncryptText(secret))
            Assert.Equal(secret, Crypto.DecryptText(encrypted))
            Assert.Equal(Text.Encoding.UTF8.GetBytes(secret), Crypto.DecryptArray(Convert.FromBase64String(encrypted)))
        End Sub

        <Fact>
        Public Sub TextNotWrittenByEncryptTextIsBadData()
            ' Licence.AddLicence refuses a code that decrypts to "Bad Data".
            Assert.Equal("Bad Data", Crypto.DecryptText("not a cipher text"))
            Assert.Equal("Bad Data", Crypto.DecryptText(Convert.ToBase64String(New Byte(15) {})))
            Assert.Equal("Bad Data", Crypto.DecryptText("ABCDEF123456")) ' Base64 of 9 bytes, no whole block
        End Sub

    End Class

End Namespace
