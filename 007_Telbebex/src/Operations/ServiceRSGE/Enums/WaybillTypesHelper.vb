' Translates waybill type codes into display names, either as a list or for a single code.
Namespace Operations.ServiceRSGE.Enums

	Friend NotInheritable Class WaybillTypesHelper

        ''' <summary>
        ''' The list holds codes 1 to 3 in order, so the list index equals the code minus one: code
        ''' 2 is index 1.
        ''' </summary>
        Friend Shared Function GetListOfStatuses() As List(Of String)
            Dim ListOfWaybilltype As New List(Of String)

            ListOfWaybilltype.Add(Resources.Dictionary.GetResource("strInner"))
            ListOfWaybilltype.Add(Resources.Dictionary.GetResource("strTransport"))
            ListOfWaybilltype.Add(Resources.Dictionary.GetResource("strNoTransport"))

            Return ListOfWaybilltype
        End Function

        Friend Shared Function GetTypeNameByNumber(ByVal number As Byte) As String
            Select Case number
                Case 1
                    Return Resources.Dictionary.GetResource("strInner")
                Case 2
                    Return Resources.Dictionary.GetResource("strTransport")
                Case 3
                    Return Resources.Dictionary.GetResource("strNoTransport")
                Case Else
                    ' Any other code, such as 0, comes back as its number in text.
                    Return CStr(number)
            End Select
        End Function

    End Class

End Namespace
