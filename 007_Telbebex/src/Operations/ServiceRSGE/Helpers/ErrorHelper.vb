Imports System.Xml
Imports Telbebex.Common.CommonModule

Namespace Operations.ServiceRSGE.Helpers

    ''' <summary>
    ''' Detects error responses from the service and shows their text from the service's error code
    ''' list.
    ''' </summary>
    Friend NotInheritable Class ErrorHelper

        ''' <summary>Checks if the given string contains an error.</summary>
        ''' <param name="text">String which contains or not error.</param>
        ''' <param name="displayError">
        '''   If set to <B>True</B>, it will
        '''   display the error message.
        ''' </param>
        ''' <returns>Has error or not.</returns>
        Friend Shared Function ContainsError(text As String, Optional displayError As Boolean = True) As Boolean
            ' A response counts as an error only when STATUS is followed directly by ID, by the
            ' end of RESULT, or by SUB_WAYBILLS.
            If text.Contains("</STATUS><ID>") Or text.Contains("</STATUS></RESULT>") Or text.Contains("</STATUS><SUB_WAYBILLS>") Then
                If displayError Then
                    DisplayErrorMessage(text)
                End If
                Return True
            End If

            Return False
        End Function

        ''' <summary>Displays the error message.</summary>
        ''' <param name="errorResponse">Error response.</param>
        Private Shared Sub DisplayErrorMessage(errorResponse As String)
            StatusBarHelper.DisplayErrorMessage(ExtractErrorMessage(errorResponse))
        End Sub

        ''' <summary>Extracts the error message from the given string.</summary>
        ''' <param name="xmlText">XML formated string.</param>
        ''' <returns>Error message.</returns>
        Private Shared Function ExtractErrorMessage(xmlText As String) As String
            Dim xmlDocument As XmlDocument = New XmlDocument()
            xmlDocument.LoadXml(xmlText)
            Return ExtractErrorMessage(xmlDocument.FirstChild)
        End Function

        ''' <summary>Extracts the error message from the given <see cref="XmlNode" />.</summary>
        ''' <param name="node">Node with the error.</param>
        ''' <returns>Error message.</returns>
        Private Shared Function ExtractErrorMessage(node As XmlNode) As String
            ' The first child of the root holds the error code, and it is compared with the code
            ' ids as text.
            Dim errorCode As String = node.FirstChild.InnerText
            ' The full code list is fetched from the service for every error, using the stored
            ' user's credentials.
            Dim errorCodes As String = RSGEClient.Client.get_error_codes(RSGEClient.User.UserName, RSGEClient.User.Password).OuterXml

            ' Passing False stops the check from displaying anything itself; an error in the code
            ' list itself is reported as a failed login.
            If ContainsError(errorCodes, False) Then
                Return "User is not autherized!"
            Else
                Dim errorCodesResult As Models.ErrorCodes = XMLDeserialize(Of Models.ErrorCodes)(errorCodes)
                ' Returns Nothing when no listed code matches.
                Return errorCodesResult.Errors.FirstOrDefault(Function(item) item.Id = errorCode)?.Text
            End If
        End Function

    End Class

End Namespace
