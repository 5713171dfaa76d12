Option Strict Off
Option Explicit On

Partial Public Class eFakturaDataSet
    Inherits Global.System.Data.DataSet
    
    Partial Public Class BillerRow
        Inherits Global.System.Data.DataRow
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableBiller = CType(Me.Table,BillerDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property VATIdentificationNumber() As String
            Get
                Try 
                    Return CType(Me(Me.tableBiller.VATIdentificationNumberColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VATIdentificationNumber' in table 'Biller' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableBiller.VATIdentificationNumberColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property IdentificationNumber() As String
            Get
                Try 
                    Return CType(Me(Me.tableBiller.IdentificationNumberColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'IdentificationNumber' in table 'Biller' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableBiller.IdentificationNumberColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ConsolidatorsBillerID() As String
            Get
                Try 
                    Return CType(Me(Me.tableBiller.ConsolidatorsBillerIDColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ConsolidatorsBillerID' in table 'Biller' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableBiller.ConsolidatorsBillerIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Biller_Id() As Integer
            Get
                Return CType(Me(Me.tableBiller.Biller_IdColumn),Integer)
            End Get
            Set
                Me(Me.tableBiller.Biller_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsVATIdentificationNumberNull() As Boolean
            Return Me.IsNull(Me.tableBiller.VATIdentificationNumberColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetVATIdentificationNumberNull()
            Me(Me.tableBiller.VATIdentificationNumberColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsIdentificationNumberNull() As Boolean
            Return Me.IsNull(Me.tableBiller.IdentificationNumberColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetIdentificationNumberNull()
            Me(Me.tableBiller.IdentificationNumberColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsConsolidatorsBillerIDNull() As Boolean
            Return Me.IsNull(Me.tableBiller.ConsolidatorsBillerIDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetConsolidatorsBillerIDNull()
            Me(Me.tableBiller.ConsolidatorsBillerIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function GetAddressRows() As AddressRow()
            If (Me.Table.ChildRelations("Biller_Address") Is Nothing) Then
                Return New AddressRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("Biller_Address")),AddressRow())
            End If
        End Function
    End Class
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class RecipientRow
        Inherits Global.System.Data.DataRow
        
        Private tableRecipient As RecipientDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableRecipient = CType(Me.Table,RecipientDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property VATIdentificationNumber() As String
            Get
                Try 
                    Return CType(Me(Me.tableRecipient.VATIdentificationNumberColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VATIdentificationNumber' in table 'Recipient' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipient.VATIdentificationNumberColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property IdentificationNumber() As String
            Get
                Try 
                    Return CType(Me(Me.tableRecipient.IdentificationNumberColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'IdentificationNumber' in table 'Recipient' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipient.IdentificationNumberColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property BillersRecipientID() As String
            Get
                Try 
                    Return CType(Me(Me.tableRecipient.BillersRecipientIDColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'BillersRecipientID' in table 'Recipient' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipient.BillersRecipientIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Recipient_Id() As Integer
            Get
                Return CType(Me(Me.tableRecipient.Recipient_IdColumn),Integer)
            End Get
            Set
                Me(Me.tableRecipient.Recipient_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsVATIdentificationNumberNull() As Boolean
            Return Me.IsNull(Me.tableRecipient.VATIdentificationNumberColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetVATIdentificationNumberNull()
            Me(Me.tableRecipient.VATIdentificationNumberColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsIdentificationNumberNull() As Boolean
            Return Me.IsNull(Me.tableRecipient.IdentificationNumberColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetIdentificationNumberNull()
            Me(Me.tableRecipient.IdentificationNumberColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsBillersRecipientIDNull() As Boolean
            Return Me.IsNull(Me.tableRecipient.BillersRecipientIDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetBillersRecipientIDNull()
            Me(Me.tableRecipient.BillersRecipientIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function GetAddressRows() As AddressRow()
            If (Me.Table.ChildRelations("Recipient_Address") Is Nothing) Then
                Return New AddressRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("Recipient_Address")),AddressRow())
            End If
        End Function
    End Class
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class DetailsRow
        Inherits Global.System.Data.DataRow
        
        Private tableDetails As DetailsDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableDetails = CType(Me.Table,DetailsDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TotalVATExcludedAmount() As String
            Get
                Try 
                    Return CType(Me(Me.tableDetails.TotalVATExcludedAmountColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TotalVATExcludedAmount' in table 'Details' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableDetails.TotalVATExcludedAmountColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Details_Id() As Integer
            Get
                Return CType(Me(Me.tableDetails.Details_IdColumn),Integer)
            End Get
            Set
                Me(Me.tableDetails.Details_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTotalVATExcludedAmountNull() As Boolean
            Return Me.IsNull(Me.tableDetails.TotalVATExcludedAmountColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTotalVATExcludedAmountNull()
            Me(Me.tableDetails.TotalVATExcludedAmountColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function GetItemListRows() As ItemListRow()
            If (Me.Table.ChildRelations("Details_ItemList") Is Nothing) Then
                Return New ItemListRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("Details_ItemList")),ItemListRow())
            End If
        End Function
    End Class
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class ItemListRow
        Inherits Global.System.Data.DataRow
        
        Private tableItemList As ItemListDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableItemList = CType(Me.Table,ItemListDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ListType() As String
            Get
                Try 
                    Return CType(Me(Me.tableItemList.ListTypeColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ListType' in table 'ItemList' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableItemList.ListTypeColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ItemList_Id() As Integer
            Get
                Return CType(Me(Me.tableItemList.ItemList_IdColumn),Integer)
            End Get
            Set
                Me(Me.tableItemList.ItemList_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Details_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableItemList.Details_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Details_Id' in table 'ItemList' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableItemList.Details_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property DetailsRow() As DetailsRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("Details_ItemList")),DetailsRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("Details_ItemList"))
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsListTypeNull() As Boolean
            Return Me.IsNull(Me.tableItemList.ListTypeColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetListTypeNull()
            Me(Me.tableItemList.ListTypeColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsDetails_IdNull() As Boolean
            Return Me.IsNull(Me.tableItemList.Details_IdColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetDetails_IdNull()
            Me(Me.tableItemList.Details_IdColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function GetListLineItemRows() As ListLineItemRow()
            If (Me.Table.ChildRelations("ItemList_ListLineItem") Is Nothing) Then
                Return New ListLineItemRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("ItemList_ListLineItem")),ListLineItemRow())
            End If
        End Function
    End Class
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class ListLineItemRow
        Inherits Global.System.Data.DataRow
        
        Private tableListLineItem As ListLineItemDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableListLineItem = CType(Me.Table,ListLineItemDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ListLineItem_Id() As Integer
            Get
                Return CType(Me(Me.tableListLineItem.ListLineItem_IdColumn),Integer)
            End Get
            Set
                Me(Me.tableListLineItem.ListLineItem_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ItemList_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableListLineItem.ItemList_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ItemList_Id' in table 'ListLineItem' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableListLineItem.ItemList_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ItemListRow() As ItemListRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("ItemList_ListLineItem")),ItemListRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("ItemList_ListLineItem"))
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsItemList_IdNull() As Boolean
            Return Me.IsNull(Me.tableListLineItem.ItemList_IdColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetItemList_IdNull()
            Me(Me.tableListLineItem.ItemList_IdColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function GetListElementRows() As ListElementRow()
            If (Me.Table.ChildRelations("ListLineItem_ListElement") Is Nothing) Then
                Return New ListElementRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("ListLineItem_ListElement")),ListElementRow())
            End If
        End Function
    End Class
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class ListElementRow
        Inherits Global.System.Data.DataRow
        
        Private tableListElement As ListElementDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableListElement = CType(Me.Table,ListElementDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Type() As String
            Get
                Try 
                    Return CType(Me(Me.tableListElement.TypeColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Type' in table 'ListElement' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableListElement.TypeColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Usage() As String
            Get
                Try 
                    Return CType(Me(Me.tableListElement.UsageColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Usage' in table 'ListElement' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableListElement.UsageColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ListElement_Text() As String
            Get
                Try 
                    Return CType(Me(Me.tableListElement.ListElement_TextColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ListElement_Text' in table 'ListElement' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableListElement.ListElement_TextColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ListLineItem_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableListElement.ListLineItem_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ListLineItem_Id' in table 'ListElement' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableListElement.ListLineItem_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ListLineItemRow() As ListLineItemRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("ListLineItem_ListElement")),ListLineItemRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("ListLineItem_ListElement"))
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTypeNull() As Boolean
            Return Me.IsNull(Me.tableListElement.TypeColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTypeNull()
            Me(Me.tableListElement.TypeColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsUsageNull() As Boolean
            Return Me.IsNull(Me.tableListElement.UsageColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetUsageNull()
            Me(Me.tableListElement.UsageColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsListElement_TextNull() As Boolean
            Return Me.IsNull(Me.tableListElement.ListElement_TextColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetListElement_TextNull()
            Me(Me.tableListElement.ListElement_TextColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsListLineItem_IdNull() As Boolean
            Return Me.IsNull(Me.tableListElement.ListLineItem_IdColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetListLineItem_IdNull()
            Me(Me.tableListElement.ListLineItem_IdColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class TaxRow
        Inherits Global.System.Data.DataRow
        
        Private tableTax As TaxDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableTax = CType(Me.Table,TaxDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Tax_Id() As Integer
            Get
                Return CType(Me(Me.tableTax.Tax_IdColumn),Integer)
            End Get
            Set
                Me(Me.tableTax.Tax_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function GetVATRows() As VATRow()
            If (Me.Table.ChildRelations("Tax_VAT") Is Nothing) Then
                Return New VATRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("Tax_VAT")),VATRow())
            End If
        End Function
    End Class
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class VATRow
        Inherits Global.System.Data.DataRow
        
        Private tableVAT As VATDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableVAT = CType(Me.Table,VATDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property VAT_Id() As Integer
            Get
                Return CType(Me(Me.tableVAT.VAT_IdColumn),Integer)
            End Get
            Set
                Me(Me.tableVAT.VAT_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Tax_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableVAT.Tax_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Tax_Id' in table 'VAT' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableVAT.Tax_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TaxRow() As TaxRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("Tax_VAT")),TaxRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("Tax_VAT"))
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTax_IdNull() As Boolean
            Return Me.IsNull(Me.tableVAT.Tax_IdColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTax_IdNull()
            Me(Me.tableVAT.Tax_IdColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function GetItemRows() As ItemRow()
            If (Me.Table.ChildRelations("VAT_Item") Is Nothing) Then
                Return New ItemRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("VAT_Item")),ItemRow())
            End If
        End Function
    End Class
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Partial Public Class ItemRow
        Inherits Global.System.Data.DataRow
        
        Private table_Item As ItemDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.table_Item = CType(Me.Table,ItemDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Percentage() As String
            Get
                Try 
                    Return CType(Me(Me.table_Item.PercentageColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Percentage' in table 'Item' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table_Item.PercentageColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Item_Id() As Integer
            Get
                Return CType(Me(Me.table_Item.Item_IdColumn),Integer)
            End Get
            Set
                Me(Me.table_Item.Item_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property VAT_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.table_Item.VAT_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VAT_Id' in table 'Item' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table_Item.VAT_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property VATRow() As VATRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("VAT_Item")),VATRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("VAT_Item"))
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsPercentageNull() As Boolean
            Return Me.IsNull(Me.table_Item.PercentageColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetPercentageNull()
            Me(Me.table_Item.PercentageColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsVAT_IdNull() As Boolean
            Return Me.IsNull(Me.table_Item.VAT_IdColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetVAT_IdNull()
            Me(Me.table_Item.VAT_IdColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function GetTaxedAmountRows() As TaxedAmountRow()
            If (Me.Table.ChildRelations("Item_TaxedAmount") Is Nothing) Then
                Return New TaxedAmountRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("Item_TaxedAmount")),TaxedAmountRow())
            End If
        End Function
    End Class
    
End Class
