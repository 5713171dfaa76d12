' Translates waybill status codes into display names, either as an ordered list or for a single
' code.
Namespace Operations.ServiceRSGE.Enums

	Friend NotInheritable Class WaybillStatusesHelper

        ''' <summary>
        ''' The list order is saved, active, closed, revoked, so index 3 holds revoked while its
        ''' code is -2; list positions are not status codes.
        ''' </summary>
        Public Shared Function GetListOfStatuses() As List(Of String)
			Dim ListOfStatuses As New List(Of String)

            ListOfStatuses.Add(Resources.Dictionary.GetResource("strStatusSaved"))
            ListOfStatuses.Add(Resources.Dictionary.GetResource("strStatusActive"))
            ListOfStatuses.Add(Resources.Dictionary.GetResource("strStatusClosed"))
            ListOfStatuses.Add(Resources.Dictionary.GetResource("strStatusRevoked"))

			Return ListOfStatuses
		End Function

		Friend Shared Function GetStatusNameByNumber(ByVal number As SByte) As String
			Select Case number
                Case 0
                    Return Resources.Dictionary.GetResource("strStatusSaved")
                Case 1
                    Return Resources.Dictionary.GetResource("strStatusActive")
                Case 2
                    Return Resources.Dictionary.GetResource("strStatusClosed")
                Case -2
                    Return Resources.Dictionary.GetResource("strStatusRevoked")
                Case Else
                    ' Unknown codes fall back to their number as text; for example, -1 gives "-1".
                    Return CStr(number)
            End Select
		End Function
	End Class

End Namespace
