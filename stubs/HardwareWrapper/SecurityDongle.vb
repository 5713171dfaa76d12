' Stand-in for the driver of the security dongle (the hardware licence key) that the program's licence check reads
' (OperationsForm.SeccTry). No dongle is attached to this machine: TrueFill reads nothing from the key's cells and
' reports its error, so the check, where it runs, does not pass and the program ends, as its code means.
Namespace OfflineLicense

    Public Module SecurityDongle

        ''' <summary>The licence's block data, handed to the key's driver with each read.</summary>
        Public BlockData As String = "WarehouseLicenceBlock"

        ''' <summary>
        ''' Reads the key's cells for the caller into cells1 and cells2; answers the number of errors of the read.
        ''' No key is attached: nothing is read.
        ''' </summary>
        Public Function TrueFill(ByVal blockData As String, ByVal caller As String, ByVal cells1() As Double, ByVal cells2() As Double) As Double
            Return 1
        End Function

    End Module

End Namespace
