' Stand-in for the driver of the security dongle (the hardware licence key) that the program's licence check reads
' (OperationsForm.SeccTry). No dongle is attached to this machine: the driver reads no block data, and a read of the
' key's cells fills nothing and reports an error, so the check, where it runs, does not pass.
Public Module SecurityDongle

    ''' <summary>The block data read from the attached dongle; empty when no dongle is attached.</summary>
    Public ReadOnly BlockData As String = String.Empty

    ''' <summary>
    ''' Reads the key's cells for the caller into cells1 and cells2; answers the number of errors of the read.
    ''' With no dongle, nothing is read.
    ''' </summary>
    Public Function TrueFill(ByVal blockData As String, ByVal caller As String, ByVal cells1() As Double, ByVal cells2() As Double) As Double
        Return 1
    End Function

End Module
