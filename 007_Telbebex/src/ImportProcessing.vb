' Specialises the ReceiveDebitNote operation for import processing. The constructor flags the
' instance and makes purchase price matter, and the overrides supply texts and column rules. Its
' own logic spreads an extra expense amount over the operation's rows. CalculateExpensesByQtty or
' CalculateExpensesByAmount picks a per-unit formula, and CalculateByRows runs it over
' OperationTable, writes each result to PriceIn, then calls CalculateTotal. Rows need Quantity and
' OriginalPriceIn values for this.
Imports Telbebex.Data
Imports Telbebex.Operations

''' <summary>
''' Клас за описание на поведението на операция Обработка на Внос
''' </summary>
''' <remarks></remarks>
Public Class ImportProcessing

    Inherits ReceiveDebitNote

    Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal cfg As Telbebex.Setup.Configuration)
        MyBase.New(dbApp, dbRepl, cfg, True)
        m_isImportProcessing = True
        operOptions.PurchasePriceMatters = True
    End Sub

    ''' <summary>
    ''' Passes straight through to the base table and holds no storage of its own. The expense
    ''' methods read and write rows through it.
    ''' </summary>
    Public Shadows Property OperationTable() As DataTable
        Get
            Return MyBase.OperationTable
        End Get
        Set(ByVal value As DataTable)
            MyBase.OperationTable = value
        End Set
    End Property

    Public Overrides Function GetHelpKeyword() As String
        Return Telbebex.Resources.Dictionary.GetResource("mnuOperManagementImportProcessing.Text")
    End Function

    ''' <summary>
    ''' Връща произволен текст за AppliedForm
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetFormText() As String
        Return Telbebex.Resources.Dictionary.GetResource("strInvoices")
    End Function

    ''' <summary>
    ''' Връща произволен текст за Title на Формата
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetCaptionText() As String
        Return Telbebex.Resources.Dictionary.GetResource("mnuOperManagementImportProcessing.Text")
    End Function

    Public Overrides Function GetSpecificColumns() As String()
        Return New String() {"BasePrice", "CalculatedPrice"}
    End Function

    ''' <summary>
    ''' коя от колоните на DT са readonly
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetReadOnlyColumns() As String()
        Dim readOnlyCols As New List(Of String)

        ' PriceIn is read-only in the grid, so it only changes through PatchDataLoading and the
        ' expense distribution.
        readOnlyCols.AddRange(New String() {"Code", "Name", "Barcode1", "Catalog1", "Quantity",
                                            "BasePrice", "PriceIn", "RowNumber", "DisplaySum"
                                             })
        If IsLotsActive Then
            readOnlyCols.Add("LotName")
        End If
        Return readOnlyCols.ToArray()
    End Function

    ''' <summary>
    ''' Връща списък с колони, които не биха били добавени от ColumnsInfo
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetExceptionBaseColumns() As String()
        Return New String() {"Measure"}
    End Function

    Protected Overrides Sub PatchDataLoading(ByVal dataRowToPatch As DataRow)
        ' Every loaded row starts with PriceIn 0. The distribution takes each row's price from
        ' OriginalPriceIn instead.
        dataRowToPatch("PriceIn") = 0
    End Sub

    ''' <summary>
    ''' Common signature so CalculateByRows can run either formula. Each returns a per-unit amount
    ''' for one row.
    ''' </summary>
    Public Delegate Function CalculateExpensesDelegate(ByVal amountToAdd As Double, ByVal qttyAmount As Double, ByVal docAmount As Double, ByVal unitQtty As Double, ByVal basePrice As Double) As Double

    Public Sub CalculateExpensesByQtty(ByVal amountToAdd As Double)
        Dim processor As CalculateExpensesDelegate = AddressOf CalculateByQtty

        CalculateByRows(processor, amountToAdd)
    End Sub

    Public Sub CalculateExpensesByAmount(ByVal amountToAdd As Double)
        Dim processor As CalculateExpensesDelegate = AddressOf CalculateByAmount

        CalculateByRows(processor, amountToAdd)
    End Sub

    Private Sub CalculateByRows(ByVal calc As CalculateExpensesDelegate, ByVal amountToAdd As Double)
        Dim docAmount As Double = 0
        Dim qttyAmount As Double
        Dim unitQtty As Double
        Dim basePrice As Double

        ' първоначаое взимаме броя на всички еденици в операцията
        qttyAmount = OperationTable.Compute("SUM(Quantity)", String.Empty)

        For Each row As DataRow In OperationTable.Rows
            ' сумираме количество * цена на ред и го добавяме към общата сума
            docAmount = docAmount + CDbl(row("Quantity")) * CDbl(row("OriginalPriceIn"))
        Next

        For Each row As DataRow In OperationTable.Rows
            unitQtty = row("Quantity")
            basePrice = row("OriginalPriceIn")
            'присвояваме новата цена
            row("PriceIn") = calc.Invoke(amountToAdd, qttyAmount, docAmount, unitQtty, basePrice)
        Next

        ' Runs once after all rows change, so the total reflects the new PriceIn values.
        CalculateTotal()
    End Sub

    Private Function CalculateByQtty(ByVal amountToAdd As Double, ByVal qttyAmount As Double, ByVal docAmount As Double, ByVal unitQtty As Double, ByVal basePrice As Double) As Double
        Dim result As Double
        ' Any zero gives the row 0 instead of dividing by zero.
        If qttyAmount = 0 Or unitQtty = 0 Or amountToAdd = 0 Or unitQtty = 0 Then
            result = 0
        Else
            ' The unitQtty terms cancel, so every row gets amountToAdd / qttyAmount per unit. For
            ' example, adding 100 over 50 units in total gives 2 on each row.
            result = unitQtty / qttyAmount * amountToAdd / unitQtty
        End If
        Return result
    End Function

    Private Function CalculateByAmount(ByVal amountToAdd As Double, ByVal qttyAmount As Double, ByVal docAmount As Double, ByVal unitQtty As Double, ByVal basePrice As Double) As Double
        Dim result As Double
        Dim rowBaseAmount As Double = unitQtty * basePrice

        If rowBaseAmount = 0 Or docAmount = 0 Or amountToAdd = 0 Or unitQtty = 0 Then
            result = 0
        Else
            ' The row's share of the document value, spread over its units. A row of 2 at 10 (20)
            ' in a document worth 100, with 50 to add, gets 20/100*50 = 10, which is 5 per unit.
            result = rowBaseAmount / docAmount * amountToAdd / unitQtty
        End If
        Return result
    End Function

End Class
