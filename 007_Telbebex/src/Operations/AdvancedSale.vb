Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup
Imports Telbebex.Resources

Imports System.Globalization
Imports System.Data

Imports System.Windows.Forms


Namespace Operations
''' <summary>
''' A sale whose rows carry an OSS VAT name and percent. Each row's VAT rate is taken from that
''' percent rather than from the standard groups.
''' </summary>
Public Class AdvancedSale
    Inherits Sale

#Region " Constructors "

    Public Sub New(ByVal dbApp As Data.Database, _
      ByVal dbRepl As Data.Database, _
      ByVal currentConfig As Configuration)

        MyBase.New(dbApp, dbRepl, currentConfig, TOperType.AdvancedSale)

        Me.m_operType = TOperType.AdvancedSale

        InitOSS()

    End Sub

#End Region

    Public Overrides Function GetSpecificColumns() As String()
        ' StoreQuantity must be first in the array
        Dim columns As String()
        If m_config.HideQuantityInGoods Then
            columns = New String() {"PriceOut", "Discount", "OSSVATName"}
        Else
            columns = New String() {"StoreQuantity", "PriceOut", "Discount", "OSSVATName"}
        End If

        Return columns
    End Function

    Protected Overrides Function GetExpressionRowSum() As String
        ' Discount is a percent, e.g. Quantity 2, CurrencyRate 1, PriceOut 10, Discount 15 gives 2
        ' * 1 * (10 - 1.5) = 17.
        Return "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / 100)))"
    End Function

    Protected Overrides Sub InitOperationTables()
        MyBase.InitOperationTables()

        Dim dc As DataColumn

        ' OSSVATPercent
        dc = New DataColumn("OSSVATPercent", GetType(Double))
        dc.DefaultValue = 0
        OperationTable.Columns.Add(dc)

        ' OSSVATName
        dc = New DataColumn("OSSVATName", GetType(String))
        dc.DefaultValue = String.Empty
        OperationTable.Columns.Add(dc)

    End Sub

    Protected Overrides Sub FillSpecificDataInOperationRow(ByRef dr As DataRow, _
      ByVal opData As OperationData)
        dr("OSSVATPercent") = opData.OSSVATPercent
        dr("OSSVATName") = opData.OSSVATName
    End Sub

    Protected Overrides Sub OperationTable_OnColumnChanged(ByVal sender As Object, _
      ByVal e As System.Data.DataColumnChangeEventArgs)

        e.Row.EndEdit()
        ' recalculates total amounts
        CalculateTotal()
    End Sub


    ''' <summary>
    ''' Gets the partener`s note and trying to anylize it by checking if it contains line like OSS=BG , where BG are the countries ISOCode. If there is a match, the special VATGroups is set.
    ''' This method and the VATGroupsByCountries datatable are not in damon, because it is independant of the installation culture (Ex. even a USA standard company can sell goods in France where this special VATGroups apply). 
    ''' This feature here is optional. If you want to have this feature, just override data in a heir class. If no VATGroups for the specified country - all VATgroups are retrieved.
    ''' </summary>
    ''' <param name="partnerID"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPartnerChanged(ByVal partnerID As Integer)
        Dim partnerNote As String = Convert.ToString(dbOperations.ExecuteScalar("SELECT Note2 FROM partners WHERE ID = ?", partnerID))
        ' Regex.IsMatch does not accept Nothing, so a missing note becomes an empty string.
        partnerNote = CStr(IIf(partnerNote Is Nothing, String.Empty, partnerNote))
        Dim OSSCountryCode As String = ""

        ' The pattern is anchored per line, so one line of the note must be exactly OSS= plus two
        ' word characters, e.g. "OSS=FR" yields "FR". Other lines of the note are ignored.
        If System.Text.RegularExpressions.Regex.IsMatch(partnerNote, "^(OSS=(\w\w))\r?$", System.Text.RegularExpressions.RegexOptions.Multiline) Then
            OSSCountryCode = System.Text.RegularExpressions.Regex.Matches(partnerNote, "^(OSS=(\w\w))\r?$", System.Text.RegularExpressions.RegexOptions.Multiline)(0).Result("$2")
        End If

        Dim filteredVATGroupsByCountries As DataView = VATGroupsByCountries.DefaultView
        filteredVATGroupsByCountries.RowFilter = String.Empty
        ' The code holds only word characters, so it cannot contain a quote that would break the
        ' filter string.
        filteredVATGroupsByCountries.RowFilter = String.Format("ISOCode = '{0}'", OSSCountryCode)

        ' ToTable builds a new table, so later RowFilter changes on VATGroupsByCountries do not
        ' alter these groups.
        Dim vatGroups As DataTable = filteredVATGroupsByCountries.ToTable.Copy

        If vatGroups.Rows.Count = 0 Then


            'step 1 - get VATPercent only part
            vatGroups = dbOperations.ExecuteDataset("SELECT VATValue AS VATPercent FROM VATGroups").Tables(0)
            'step 2 - create Name column
            vatGroups.Columns.Add("Name")
            'step 3 - fill the Name column
            For Each dr As DataRow In vatGroups.Rows
                ' CStr formats with the current culture, e.g. 20 becomes "20%", and 9.5 may become
                ' "9,5%".
                dr("Name") = CStr(dr("VATPercent")) & "%"
            Next
            
        End If

        ' Every row below takes the first group, so this view must not be empty.
        OSSVATGroups = vatGroups.DefaultView

        ' A partner change re-rates rows already entered, e.g. a first group of 9 sets VATValue
        ' 0.09 on each row.
        For Each dr As DataRow In OperationTable.Rows
            Dim opData As OperationData = GetOperationRow(dr)
            opData.VATValue = CType(OSSVATGroups.Item(0)("VATPercent"), Double) / 100
            opData.OSSVATPercent = CType(OSSVATGroups.Item(0)("VATPercent"), Double)
            opData.OSSVATName = CType(OSSVATGroups.Item(0)("Name"), String)
            ModifyOperationRow(opData, dr)
        Next


    End Sub

    Public Overrides Function GetOperationRow(ByVal rowToGet As DataRow) As OperationData
        Dim opData As OperationData

        opData = MyBase.GetOperationRow(rowToGet)
        opData.OSSVATPercent = CType(IIf(IsDBNull(rowToGet("OSSVATPercent")), 0, rowToGet("OSSVATPercent")), Double)
        opData.OSSVATName = CType(IIf(IsDBNull(rowToGet("OSSVATName")), String.Empty, rowToGet("OSSVATName")), String)
        ' VATValue is derived from the stored OSS percent here. GetOperationData keeps the base
        ' VATValue instead.
        opData.VATValue = CType(IIf(IsDBNull(rowToGet("OSSVATPercent")), 0, rowToGet("OSSVATPercent")), Double) / 100

        Return opData
    End Function

    Protected Overrides Function GetDataForOperation(ByVal operType As TOperType, ByVal acct As Integer) As System.Collections.ArrayList
        Dim opDataArr As ArrayList = MyBase.GetDataForOperation(operType, acct)

        For Each opData As OperationData In opDataArr
            ' A saved rate is matched back to its group, e.g. VATValue 0.2 filters on VATPercent =
            ' '20'. Rounding to two decimals removes floating-point residue before the compare.
            OSSVATGroups.RowFilter = String.Format("VATPercent = '{0}'", Math.Round((CType(opData.VATValue, Double) * 100), 2))
            If OSSVATGroups.Count = 0 Then
                ' With no matching group the filter is cleared, so the first group replaces the
                ' saved rate.
                OSSVATGroups.RowFilter = String.Empty
            End If

            opData.OSSVATPercent = CType(OSSVATGroups.Item(0)("VATPercent"), Double)
            opData.OSSVATName = CType(OSSVATGroups.Item(0)("Name"), String)
            opData.VATValue = CType(opData.OSSVATPercent, Double) / 100

            ' The view is left unfiltered for later callers that read Item(0).
            OSSVATGroups.RowFilter = String.Empty
        Next

        Return opDataArr
    End Function

    Public Overrides Function GetOperationData(ByVal rowToGet As DataRow) As OperationData
        Dim opData As OperationData

        opData = MyBase.GetOperationData(rowToGet)
        opData.OSSVATPercent = CType(IIf(IsDBNull(rowToGet("OSSVATPercent")), 0, rowToGet("OSSVATPercent")), Double)
        opData.OSSVATName = CType(IIf(IsDBNull(rowToGet("OSSVATName")), String.Empty, rowToGet("OSSVATName")), String)

        Return opData
    End Function

    Public Overrides Function GetCaptionText() As String
        Dim strCaption As String
        Select Case OperState
            Case TOperationState.New, _
              TOperationState.Copy
                strCaption = Dictionary.GetResource("strAdvancedSale")
            Case TOperationState.Edit
                strCaption = Dictionary.GetResource("strEditAdvancedSale") & _
                  " " & Dictionary.GetResource("strNo") & _
                  Format(m_docNumber, "0000000000") & _
                    " / " & m_docDate.ToString("d", SystemDTFI())
            Case Else
                strCaption = Dictionary.GetResource("strAdvancedSale")
        End Select
        Return strCaption
    End Function

    Public Overrides Function GetOperationIcon() As System.Drawing.Icon
        Return CType(RM.GetObject("IconAdvanced", CultureInfo.InvariantCulture), System.Drawing.Icon)
    End Function

    Friend Overrides Function GetSerializationFileName() As String
        Return "AdvancedSaleForm"
    End Function

    Public Overrides Function GetHelpKeyword() As String
        Dim strHelpKeyword As String
        Select Case OperState
            Case TOperationState.New, _
              TOperationState.Copy
                strHelpKeyword = Dictionary.GetResource("strAdvancedSale")
            Case TOperationState.Edit
                strHelpKeyword = Dictionary.GetResource("strEditAdvancedSale")
            Case Else
                strHelpKeyword = Dictionary.GetResource("strAdvancedSale")
        End Select
        Return strHelpKeyword
    End Function

End Class
End Namespace
