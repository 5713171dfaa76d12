Imports Telbebex.Common.CommonModule

Namespace Operations.ServiceRSGE.Enums

    ''' <summary>
    ''' How the waybill enums are sent to RS.GE and taken into the warehouse.
    ''' </summary>
    Module EnumExtensions

        ''' <summary>The number of a waybill type as the service writes it ("1" for Inner).</summary>
        <Extension>
        Public Function ToStringAsIndex(ByVal value As WaybillTypes) As String
            Return CInt(value).ToString()
        End Function

        ''' <summary>The number of a waybill status as the service writes it ("-2" for Revoked).</summary>
        <Extension>
        Public Function ToStringAsIndex(ByVal value As WaybillStatuses) As String
            Return CInt(value).ToString()
        End Function

        ''' <summary>
        ''' The document a received waybill becomes: a waybill for an inner move is a transfer,
        ''' the others deliver goods.
        ''' </summary>
        <Extension>
        Public Function AsOperType(ByVal value As WaybillTypes) As TOperType
            If value = WaybillTypes.Inner Then Return TOperType.Transfer
            Return TOperType.Delivery
        End Function

    End Module

End Namespace
