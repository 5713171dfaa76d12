Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace Operations

    ''' <summary>
    ''' The documents that a saved document asks the main window to open, through the delegates the main window sets
    ''' (Delegates.AutomaticRequest of the sale, Delegates.AutomaticInboundControl of the delivery): each is a new
    ''' document filled from the one saved, in its form.
    ''' </summary>
    Public Module AutomaticDocuments

        ''' <summary>
        ''' A request of the location and operator for the goods of the rows, at the quantities they hold (the sale
        ''' hands on what its stock lacked); rows without a quantity are left out.
        ''' </summary>
        Public Function NewRequestForm(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal config As Configuration,
                                       ByVal objectID As Integer, ByVal operatorID As Integer, ByVal items As DataTable) As RequestForm
            Dim request As New Request(dbApp, dbRepl, config)
            request.ObjectID = objectID
            request.OperatorID = operatorID
            For Each item As DataRow In items.Rows
                If CInt(item("GoodID")) > 0 AndAlso CDbl(item("Quantity")) > 0 Then
                    request.AddOperationRow(request.GetOperationRow(item))
                End If
            Next
            Return New RequestForm(request)
        End Function

        ''' <summary>The input control of a saved document (a delivery): a new input control of its rows.</summary>
        Public Function NewInputControlForm(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal config As Configuration,
                                            ByVal acct As Integer, ByVal operType As TOperType) As InputControlForm
            Dim control As New InputControl(dbApp, dbRepl, config)
            control.LoadOperationFromDatabase(operType, acct)
            Return New InputControlForm(control)
        End Function

    End Module

End Namespace
