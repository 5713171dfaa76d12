Namespace Common

    Partial Public Module CommonModule

        ''' <summary>
        ''' The Sign of the rows of a document in the operations table (operations.GetOperationSign):
        ''' -1 the goods go out, 1 they come in, 0 a document of a sum only (a note by sum).
        ''' </summary>
        Public Enum OperationSign
            MinusSign = -1
            Out = -1
            tosNone = 0
            PlusSign = 1
        End Enum

        ''' <summary>The ReceiptType of an ecrreceipts row (DeviceManagerSettings.CommonEnums.ReceiptTypes).</summary>
        Public Enum TFPReceiptType
            frcFiscal = 1   ' ReceiptTypes.Fiscal
        End Enum

    End Module

End Namespace
