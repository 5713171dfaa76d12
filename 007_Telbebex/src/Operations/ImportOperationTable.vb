Imports Telbebex.Common.CommonModule

''' <summary>
''' The rows of a document to import (from a report result, a price rule or a received RS.GE
''' waybill): one row per item with its quantity, the document's partner, location and operator,
''' and optionally prices, lot data and the time of entry. operations.ImportOperation takes them
''' in; CommonModule.ReportsResultStructure.ResultTable carries them.
''' </summary>
Public Class ImportOperationTable
    Inherits DataTable

    ''' <summary>
    ''' Every column except the two prices and the three dates gets a default. A row from
    ''' NewImportOperationRow can therefore be read through the non-nullable properties of
    ''' ImportOperationRow before the importer sets anything. The five columns without a default
    ''' start as DBNull and read back as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New("ImportOperation")
        Columns.Add("ItemID", GetType(Integer)).DefaultValue = 0
        Columns.Add("PartnerID", GetType(Integer)).DefaultValue = 0
        Columns.Add("LocationID", GetType(Integer)).DefaultValue = 0
        Columns.Add("OperatorID", GetType(Integer)).DefaultValue = 0
        Columns.Add("OperType", GetType(Integer)).DefaultValue = 0
        Columns.Add("DocNumber", GetType(Integer)).DefaultValue = 0
        Columns.Add("Quantity", GetType(Double)).DefaultValue = 0
        Columns.Add("PriceIn", GetType(Double))
        Columns.Add("PriceOut", GetType(Double))
        ' A fresh row has Lot " " (a single space) and LotID 1, not an empty string and 0. An
        ' import that gives no lot data keeps these values.
        Columns.Add("Lot", GetType(String)).DefaultValue = " "
        Columns.Add("LotID", GetType(Integer)).DefaultValue = 1
        Columns.Add("SerialNo", GetType(String)).DefaultValue = String.Empty
        Columns.Add("EndDate", GetType(Date))
        Columns.Add("ProductionDate", GetType(Date))
        Columns.Add("LotLocation", GetType(String)).DefaultValue = String.Empty
        Columns.Add("Note", GetType(String)).DefaultValue = String.Empty
        Columns.Add("UserRealTime", GetType(Date))
    End Sub

    ''' <summary>
    ''' Returns a detached row typed as ImportOperationRow. As with any DataTable row, it joins the
    ''' table only after Rows.Add. The cast holds because NewRowFromBuilder builds this type.
    ''' </summary>
    Public Function NewImportOperationRow() As ImportOperationRow
        Return CType(NewRow(), ImportOperationRow)
    End Function

    ''' <summary>
    ''' DataTable calls this whenever it makes a row, so NewRow and Rows.Add with a value array both
    ''' produce ImportOperationRow. Without this override the cast in NewImportOperationRow fails.
    ''' </summary>
    Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
        Return New ImportOperationRow(builder)
    End Function

    ''' <summary>
    ''' Gives DataTable the row class that NewRowFromBuilder creates, so the two overrides must name
    ''' the same type.
    ''' </summary>
    Protected Overrides Function GetRowType() As Type
        Return GetType(ImportOperationRow)
    End Function
End Class

''' <summary>
''' A row of ImportOperationTable. The prices and dates are optional: Nothing when the import gives
''' none (the item card's values are taken then).
''' </summary>
Public Class ImportOperationRow
    Inherits DataRow

    ''' <summary>
    ''' Friend: rows come only through the table's row-making path, which supplies the builder.
    ''' </summary>
    Friend Sub New(ByVal builder As DataRowBuilder)
        MyBase.New(builder)
    End Sub

    ''' <summary>
    ''' Maps DBNull to Nothing and otherwise converts the stored value to T. T matches the column's
    ''' type: Double for the prices, Date for the dates.
    ''' </summary>
    Private Function ValueOf(Of T As Structure)(ByVal column As String) As T?
        If IsNull(column) Then Return Nothing
        Return CType(Me(column), T)
    End Function

    ''' <summary>
    ''' The inverse of ValueOf. Nothing is stored as DBNull.Value, because a DataRow cell takes
    ''' DBNull and not a null reference. This also lets a price or date be cleared again.
    ''' </summary>
    Private Sub SetOptional(Of T As Structure)(ByVal column As String, ByVal value As T?)
        Me(column) = If(value.HasValue, CObj(value.Value), DBNull.Value)
    End Sub

    Public Property ItemID As Integer
        Get
            Return CInt(Me("ItemID"))
        End Get
        Set(ByVal value As Integer)
            Me("ItemID") = value
        End Set
    End Property

    Public Property PartnerID As Integer
        Get
            Return CInt(Me("PartnerID"))
        End Get
        Set(ByVal value As Integer)
            Me("PartnerID") = value
        End Set
    End Property

    Public Property LocationID As Integer
        Get
            Return CInt(Me("LocationID"))
        End Get
        Set(ByVal value As Integer)
            Me("LocationID") = value
        End Set
    End Property

    Public Property OperatorID As Integer
        Get
            Return CInt(Me("OperatorID"))
        End Get
        Set(ByVal value As Integer)
            Me("OperatorID") = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as the Integer value of TOperType. Any Integer read back converts to the enum, even
    ''' one that names no member. A new row reads as the member with value 0.
    ''' </summary>
    Public Property OperType As TOperType
        Get
            Return CType(CInt(Me("OperType")), TOperType)
        End Get
        Set(ByVal value As TOperType)
            Me("OperType") = CInt(value)
        End Set
    End Property

    Public Property DocNumber As Integer
        Get
            Return CInt(Me("DocNumber"))
        End Get
        Set(ByVal value As Integer)
            Me("DocNumber") = value
        End Set
    End Property

    ''' <summary>
    ''' A fresh row has quantity 0 until the importer sets it.
    ''' </summary>
    Public Property Quantity As Double
        Get
            Return CDbl(Me("Quantity"))
        End Get
        Set(ByVal value As Double)
            Me("Quantity") = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing means the import gives no purchase price. The getter turns DBNull into Nothing, and
    ''' setting Nothing empties the cell again.
    ''' </summary>
    Public Property PriceIn As Double?
        Get
            Return ValueOf(Of Double)("PriceIn")
        End Get
        Set(ByVal value As Double?)
            SetOptional("PriceIn", value)
        End Set
    End Property

    Public Property PriceOut As Double?
        Get
            Return ValueOf(Of Double)("PriceOut")
        End Get
        Set(ByVal value As Double?)
            SetOptional("PriceOut", value)
        End Set
    End Property

    ''' <summary>
    ''' CStr throws on DBNull, so this getter relies on the column's default keeping the cell
    ''' non-null.
    ''' </summary>
    Public Property Lot As String
        Get
            Return CStr(Me("Lot"))
        End Get
        Set(ByVal value As String)
            Me("Lot") = value
        End Set
    End Property

    Public Property LotID As Integer
        Get
            Return CInt(Me("LotID"))
        End Get
        Set(ByVal value As Integer)
            Me("LotID") = value
        End Set
    End Property

    Public Property SerialNo As String
        Get
            Return CStr(Me("SerialNo"))
        End Get
        Set(ByVal value As String)
            Me("SerialNo") = value
        End Set
    End Property

    Public Property EndDate As Date?
        Get
            Return ValueOf(Of Date)("EndDate")
        End Get
        Set(ByVal value As Date?)
            SetOptional("EndDate", value)
        End Set
    End Property

    Public Property ProductionDate As Date?
        Get
            Return ValueOf(Of Date)("ProductionDate")
        End Get
        Set(ByVal value As Date?)
            SetOptional("ProductionDate", value)
        End Set
    End Property

    Public Property LotLocation As String
        Get
            Return CStr(Me("LotLocation"))
        End Get
        Set(ByVal value As String)
            Me("LotLocation") = value
        End Set
    End Property

    Public Property Note As String
        Get
            Return CStr(Me("Note"))
        End Get
        Set(ByVal value As String)
            Me("Note") = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing when the import gives no time of entry, as the column has no default.
    ''' </summary>
    Public Property UserRealTime As Date?
        Get
            Return ValueOf(Of Date)("UserRealTime")
        End Get
        Set(ByVal value As Date?)
            SetOptional("UserRealTime", value)
        End Set
    End Property
End Class
