' Returns the two translated transport names, vehicle first and then other, in a fixed order for
' list display.
Namespace Operations.ServiceRSGE.Enums

	Friend NotInheritable Class WaybillTransportsHelper

        Public Shared Function GetListOfStatuses() As List(Of String)
            Dim ListOfTransports As New List(Of String)

            ListOfTransports.Add(Resources.Dictionary.GetResource("strTransportVahicle"))
            ListOfTransports.Add(Resources.Dictionary.GetResource("strTransportOther"))

            Return ListOfTransports
        End Function
    End Class

End Namespace
