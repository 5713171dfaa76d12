''' <summary>
''' The operation a price revaluation applies to the source price (DocumentsSource.GetRevaluationPrintDataSet).
''' </summary>
Public Enum ArithmeticOperators
    aoAddition
    aoSubtraction
    aoMultiplication
    aoDivision
    aoPercentageIncrease
    aoPercentageIncreaseBack
    aoPercentageDecrease
End Enum
