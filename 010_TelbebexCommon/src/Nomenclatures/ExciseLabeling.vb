Imports Telbebex.Common.CommonModule
Imports Telbebex.Data

Namespace Nomenclatures

    ''' <summary>
    ''' The markings of labelled goods (GS1 DataMatrix codes with GTIN and serial): asks for the
    ''' code of an item, checks a code and keeps the codes that documents move (table
    ''' egaisexcises).
    ''' </summary>
    Public Class ExciseLabeling

        ''' <summary>A marking as the egaisexcises table keeps it.</summary>
        Public Class ExciseStructure
            Public ItemType As eLabeledItemsType
            Public GTIN As String = String.Empty
            Public Serial As String = String.Empty
            ''' <summary>The code as scanned (or GTIN and serial joined).</summary>
            Public Excise As String = String.Empty
        End Class

        Private ReadOnly dbApplication As Database
        Private ReadOnly m_country As TCountry

        Public Sub New(ByVal dbApp As Database, ByVal country As TCountry)
            dbApplication = dbApp
            m_country = country
        End Sub

        ''' <summary>
        ''' Asks for the code of one labelled item. A GS1 code gives GTIN, serial and quantity
        ''' (37: the count of a set); cancelling gives LabelType None and quantity 0.
        ''' </summary>
        Public Function ShowDatamatrixForm(ByVal goodType As GoodType) As TLabeledItemType
            Dim result As New TLabeledItemType
            result.LabelType = eLabeledItemsType.None
            Dim code As String = InputForm.Ask("DataMatrix", String.Empty)
            If String.IsNullOrEmpty(code) OrElse code.Trim() = String.Empty Then Return result
            result.Excise = code.Trim().Replace(ChrW(29), String.Empty)
            result.Quantity = 1
            Dim ais As Dictionary(Of String, String) = BarcodeSearchProvider.ParseGS1(code.Trim())
            If ais Is Nothing Then
                result.LabelType = eLabeledItemsType.LItemUnknown
                Return result
            End If
            result.GTIN = ais("01")
            If ais.ContainsKey("21") Then result.Serial = ais("21")
            If ais.ContainsKey("37") Then
                result.LabelType = eLabeledItemsType.IsSet
                result.Quantity = Val(ais("37"))
            Else
                result.LabelType = eLabeledItemsType.IsItem
            End If
            Return result
        End Function

        ''' <summary>
        ''' Checks the structure of a GS1 code: GS1Duplicate when it names one application
        ''' identifier twice (a code read twice into one), else Valid; Invalid for a code that is
        ''' not GS1.
        ''' </summary>
        Public Shared Function CheckGS1Datamatrix(ByVal excise As String, ByVal country As TCountry) As eGS1ValidationResult
            Dim code As String = If(excise, String.Empty).Trim()
            Dim ais As Dictionary(Of String, String) = BarcodeSearchProvider.ParseGS1(code)
            If ais Is Nothing Then Return eGS1ValidationResult.Invalid
            Dim gtinAt As Integer = code.IndexOf("01" & ais("01"), StringComparison.Ordinal)
            If gtinAt >= 0 AndAlso code.IndexOf("01" & ais("01"), gtinAt + 16, StringComparison.Ordinal) >= 0 Then Return eGS1ValidationResult.GS1Duplicate
            Return eGS1ValidationResult.Valid
        End Function

        ''' <summary>Keeps the marking of a good that a document moved.</summary>
        Public Sub SaveDatamatrixIntoEgaisExcisesTable(ByVal goodID As Integer, ByVal objectID As Integer, ByVal data As ExciseStructure, ByVal operType As TOperType)
            dbApplication.ExecuteNonQuery("INSERT INTO egaisexcises (GoodID, ObjectID, Excise, GTIN, Serial, ItemType, OperType, Date) VALUES (?, ?, ?, ?, ?, ?, ?, ?)",
                                          goodID, objectID, data.Excise, data.GTIN, data.Serial, CInt(data.ItemType), CInt(operType), DateTime.Now)
        End Sub

    End Class

End Namespace
