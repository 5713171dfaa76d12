' Extension helpers turn waybill enums into the numeric strings and the operation type that the
' rest of the code expects.
Imports Telbebex.Common.CommonModule

Namespace Operations.ServiceRSGE.Enums

	Friend Module EnumExtensions
		<Extension>
		Public Function ToStringAsIndex(ByVal myEnum As WaybillTypes) As String
			Return CByte(myEnum).ToString()
		End Function

		Public Function ToStringAsIndex(ByVal myEnum As WaybillTransports) As String
			Return CInt(myEnum).ToString()
		End Function

		<Extension>
		Public Function ToStringAsIndex(ByVal myEnum As WaybillStatuses) As String
			' CSByte keeps negative status codes signed, so a value of -2 becomes "-2".
			Return CSByte(myEnum).ToString()
		End Function

        ''' <summary>
        ''' Convert a waybill type to Common.TOperType.
        ''' </summary>
		<Extension>
		Public Function AsOperType(ByVal myEnum As WaybillTypes) As TOperType
			' Every waybill type maps to this same operation type.
			Return TOperType.otWaybillRSGE
		End Function

	End Module

End Namespace
