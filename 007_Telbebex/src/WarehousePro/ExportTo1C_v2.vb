' Builds an XML file of warehouse data in two steps. FillPurchaseInvoiceData loads the reference
' tables, plus the operations and payments of a date range, into one DataSet held in inputData,
' and records the range and the exporting user's name in exportParams. ExportData then passes
' those to Export, which opens the file named by ExportFileName and writes a header followed by
' one section per table in a fixed order. The item, partner, location, user and payment writers
' each copy their source table into a new table shaped for the output, and skip the section when
' the source is absent or empty. Operations are streamed element by element instead, grouping
' consecutive rows into documents. The fill must run before ExportData, since Export reads only
' what the fill left in inputData and exportParams.
Imports System.Xml
Imports Telbebex.Common
Imports System.Text
Imports System.Globalization

Namespace WarehousePro
''' <summary>
''' The fields below hold what the last fill loaded until the next fill replaces them.
''' </summary>
Public Class ExportTo1C_v2
    Implements IAccountingExport

    ''' <summary>
    ''' Set only by FillPurchaseInvoiceData, and every section writer looks up its tables here by
    ''' name. ExportItems and ExportPayments add relations to this DataSet that remain after they
    ''' return.
    ''' </summary>
    Dim inputData As DataSet
    Dim dbConnection As Telbebex.Data.Database
    ''' <summary>
    ''' Decides in FillPurchaseInvoiceData whether operation prices are read as stored or with their
    ''' VAT added.
    ''' </summary>
    Dim VATIncluded As Boolean
    Dim VATRegistered As Boolean
    ''' <summary>
    ''' Looked up in Users during the fill to get the name written as UserName in the header.
    ''' </summary>
    Dim activeUserID As Integer
    ''' <summary>
    ''' Filled together with inputData; ExportData hands it to Export for the header.
    ''' </summary>
    Dim exportParams As ExportParameters

    ''' <summary>
    ''' A relative name, so the file is placed in the process's current directory, and XmlTextWriter
    ''' creates or overwrites it there.
    ''' </summary>
    Private _exportFileName As String = "whpro.xml"
    Public Property ExportFileName() As String Implements IAccountingExport.ExportFileName
        Get
            Return _exportFileName
        End Get
        Set(ByVal value As String)
            _exportFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Only stores settings; no data is read until FillPurchaseInvoiceData runs.
    ''' </summary>
    Public Sub New(ByVal dbConn As Telbebex.Data.Database, ByVal VATIncl As Boolean, _
                   ByVal VATReg As Boolean, ByVal activeUserID As Integer)
        dbConnection = dbConn
        VATIncluded = VATIncl
        VATRegistered = VATReg
        Me.activeUserID = activeUserID
    End Sub

    ''' <summary>
    ''' Sections are written in this order under one Export root element. An absent or empty section
    ''' writes nothing at all, not even an empty wrapper element.
    ''' </summary>
    Public Sub Export(ByVal params As ExportParameters)
        ' Encoding.Default is the system's ANSI code page, and WriteStartDocument names that
        ' encoding in the XML declaration.
        Dim xmlWriter As New XmlTextWriter(ExportFileName, Encoding.Default)
        Try

        xmlWriter.WriteStartDocument()

        'Root node
        xmlWriter.WriteStartElement("Export")

        WriteExportDetails(xmlWriter, params)

        ExportItems(xmlWriter)

        ExportPartners(xmlWriter)

        ExportLocations(xmlWriter)

        ExportUsers(xmlWriter)

        ExportOperations(xmlWriter)

        ExportPayments(xmlWriter)

        'Export operations root node
        If inputData.Tables.Contains("Operations") AndAlso inputData.Tables("Operations").Rows.Count Then
            xmlWriter.WriteEndElement()
        End If

        'Root end 
        xmlWriter.WriteEndElement()


        ' WriteEndDocument also closes any elements still left open.
        xmlWriter.WriteEndDocument()

        Finally
        ' Runs even when a section throws, so the file is released but holds only what was written
        ' up to the failure.
        xmlWriter.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes a fixed header: a version string, the requested range, the user name and the local
    ''' time of the export.
    ''' </summary>
    Private Sub WriteExportDetails(ByVal xmlWriter As XmlTextWriter, ByVal params As ExportParameters)
        xmlWriter.WriteStartElement("ExportDetails")

        xmlWriter.WriteElementString("Version", "1.0")
        ' The letter T is not a format specifier and is copied as is, giving a date and time
        ' joined by T with no time zone.
        xmlWriter.WriteElementString("ExportStartTime", params.exportStartDateTime.ToString("yyyy-MM-ddTHH:mm:ss"))
        ' This is dateTo exactly as passed, not the 23:59:59 bound the queries used, so a
        ' date-only value shows 00:00:00 here.
        xmlWriter.WriteElementString("ExportEndTime", params.exportEndDateTime.ToString("yyyy-MM-ddTHH:mm:ss"))
        xmlWriter.WriteElementString("UserName", params.exportUserName)
        xmlWriter.WriteElementString("ExportTime", DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss"))

        xmlWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Needs both Goods and VATGroups. Rows.Count again serves as the condition, so an empty Goods
    ''' table skips the whole section.
    ''' </summary>
    Private Sub ExportItems(ByVal xmlWriter As XmlTextWriter)
        If inputData.Tables.Contains("Goods") AndAlso inputData.Tables.Contains("VATGroups") AndAlso _
        inputData.Tables("Goods").Rows.Count Then
            Dim relationParentCol As DataColumn = inputData.Tables("VATGroups").Columns("ID")
            Dim relationChildCol As DataColumn = inputData.Tables("Goods").Columns("TaxGroup")
            ' Adding a relation built with this constructor also adds constraints. Add therefore
            ' throws if a goods TaxGroup has no matching VATGroups ID, or if VATGroups IDs repeat.
            Dim itemsVATRelation As New DataRelation("VATRelation", relationParentCol, relationChildCol)
            inputData.Relations.Add(itemsVATRelation)

            ' The table name Item becomes the element name of each row in the output.
            Dim items As New DataTable("Item")
            items.Columns.Add("ID", GetType(Integer))
            items.Columns.Add("Code", GetType(String))
            items.Columns.Add("Barcode1", GetType(String))
            items.Columns.Add("Barcode2", GetType(String))
            items.Columns.Add("Barcode3", GetType(String))
            items.Columns.Add("Catalog1", GetType(String))
            items.Columns.Add("Catalog2", GetType(String))
            items.Columns.Add("Catalog3", GetType(String))
            items.Columns.Add("Name", GetType(String))
            items.Columns.Add("Name2", GetType(String))
            items.Columns.Add("Measure1", GetType(String))
            items.Columns.Add("Measure2", GetType(String))
            items.Columns.Add("Ratio", GetType(Double))
            items.Columns.Add("PriceIn", GetType(Double))
            items.Columns.Add("PriceOut1", GetType(Double))
            items.Columns.Add("PriceOut2", GetType(Double))
            items.Columns.Add("PriceOut3", GetType(Double))
            items.Columns.Add("PriceOut4", GetType(Double))
            items.Columns.Add("PriceOut5", GetType(Double))
            items.Columns.Add("PriceOut6", GetType(Double))
            items.Columns.Add("PriceOut7", GetType(Double))
            items.Columns.Add("PriceOut8", GetType(Double))
            items.Columns.Add("PriceOut9", GetType(Double))
            items.Columns.Add("PriceOut10", GetType(Double))
            items.Columns.Add("MinQtty", GetType(Double))
            items.Columns.Add("NormalQtty", GetType(Double))
            items.Columns.Add("Description", GetType(String))
            items.Columns.Add("VATPercent", GetType(Double))
            items.Columns.Add("Deleted", GetType(Integer))

            ' Values convert to the column types declared above. DBNull stays DBNull, since new
            ' columns allow nulls.
            For Each goodsRow As DataRow In inputData.Tables("Goods").Rows
                Dim itemsRow As DataRow = items.NewRow()
                itemsRow("ID") = goodsRow("ID")
                itemsRow("Code") = goodsRow("Code")
                itemsRow("Barcode1") = goodsRow("Barcode1")
                itemsRow("Barcode2") = goodsRow("Barcode2")
                itemsRow("Barcode3") = goodsRow("Barcode3")
                itemsRow("Catalog1") = goodsRow("Catalog1")
                itemsRow("Catalog2") = goodsRow("Catalog2")
                itemsRow("Catalog3") = goodsRow("Catalog3")
                itemsRow("Name") = goodsRow("Name")
                itemsRow("Name2") = goodsRow("Name2")
                itemsRow("Measure1") = goodsRow("Measure1")
                itemsRow("Measure2") = goodsRow("Measure2")
                itemsRow("Ratio") = goodsRow("Ratio")
                itemsRow("PriceIn") = goodsRow("PriceIn")
                itemsRow("PriceOut1") = goodsRow("PriceOut1")
                itemsRow("PriceOut2") = goodsRow("PriceOut2")
                itemsRow("PriceOut3") = goodsRow("PriceOut3")
                itemsRow("PriceOut4") = goodsRow("PriceOut4")
                itemsRow("PriceOut5") = goodsRow("PriceOut5")
                itemsRow("PriceOut6") = goodsRow("PriceOut6")
                itemsRow("PriceOut7") = goodsRow("PriceOut7")
                itemsRow("PriceOut8") = goodsRow("PriceOut8")
                itemsRow("PriceOut9") = goodsRow("PriceOut9")
                itemsRow("PriceOut10") = goodsRow("PriceOut10")
                itemsRow("MinQtty") = goodsRow("MinQtty")
                itemsRow("NormalQtty") = goodsRow("NormalQtty")
                itemsRow("Description") = goodsRow("Description")
                ' Reads the VAT percent from the goods row's VAT group; for example, a TaxGroup of
                ' 3 takes VATValue from the VATGroups row with ID 3. A goods row with a null
                ' TaxGroup has no parent row, and this lookup then throws.
                itemsRow("VATPercent") = goodsRow.GetParentRow(itemsVATRelation)("VATValue")
                itemsRow("Deleted") = goodsRow("Deleted")

                items.Rows.Add(itemsRow)
            Next

            ' Placing the table in a DataSet named Items makes WriteXml wrap the Item rows in an
            ' Items element instead of a default wrapper.
            Dim dsItems As New DataSet
            dsItems.Tables.Add(items)
            dsItems.DataSetName = "Items"

            ' Writes rows only, with no schema. Columns holding DBNull are left out of their Item
            ' element.
            items.WriteXml(xmlWriter)
            ' Disposing the DataSet happens after the rows are already written to xmlWriter, so it
            ' does not affect the output.
            dsItems.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same copy pattern as ExportItems, with no lookups; rows come out as Partner
    ''' elements inside a Partners element.
    ''' </summary>
    Private Sub ExportPartners(ByVal xmlWriter As XmlTextWriter)
        If inputData.Tables.Contains("Partners") AndAlso inputData.Tables("Partners").Rows.Count Then
            Dim partners As New DataTable("Partner")
            partners.Columns.Add("ID", GetType(Integer))
            partners.Columns.Add("Code", GetType(String))
            partners.Columns.Add("Company", GetType(String))
            partners.Columns.Add("MOL", GetType(String))
            partners.Columns.Add("City", GetType(String))
            partners.Columns.Add("Address", GetType(String))
            partners.Columns.Add("Address2", GetType(String))
            partners.Columns.Add("Phone", GetType(String))
            partners.Columns.Add("Fax", GetType(String))
            partners.Columns.Add("eMail", GetType(String))
            partners.Columns.Add("TaxNo", GetType(String))
            partners.Columns.Add("Bulstat", GetType(String))
            partners.Columns.Add("BankName", GetType(String))
            partners.Columns.Add("BankCode", GetType(String))
            partners.Columns.Add("BankAcct", GetType(String))
            partners.Columns.Add("BankVATAcct", GetType(String))
            partners.Columns.Add("PriceGroup", GetType(Integer))
            partners.Columns.Add("Discount", GetType(Double))
            partners.Columns.Add("Type", GetType(Integer))
            partners.Columns.Add("UserID", GetType(Integer))
            partners.Columns.Add("UserRealTime", GetType(DateTime))
            partners.Columns.Add("Deleted", GetType(Integer))
            partners.Columns.Add("CardNumber", GetType(String))
            partners.Columns.Add("Company2", GetType(String))
            partners.Columns.Add("MOL2", GetType(String))
            partners.Columns.Add("Phone2", GetType(String))
            partners.Columns.Add("City2", GetType(String))
            partners.Columns.Add("Note1", GetType(String))
            partners.Columns.Add("Note2", GetType(String))

            For Each partnerRow As DataRow In inputData.Tables("Partners").Rows
                Dim partnersRow As DataRow = partners.NewRow()
                partnersRow("ID") = partnerRow("ID")
                partnersRow("Code") = partnerRow("Code")
                partnersRow("Company") = partnerRow("Company")
                partnersRow("MOL") = partnerRow("MOL")
                partnersRow("City") = partnerRow("City")
                partnersRow("Address") = partnerRow("Address")
                partnersRow("Address2") = partnerRow("Address2")
                partnersRow("Phone") = partnerRow("Phone")
                partnersRow("Fax") = partnerRow("Fax")
                partnersRow("eMail") = partnerRow("eMail")
                partnersRow("TaxNo") = partnerRow("TaxNo")
                partnersRow("Bulstat") = partnerRow("Bulstat")
                partnersRow("BankName") = partnerRow("BankName")
                partnersRow("BankCode") = partnerRow("BankCode")
                partnersRow("BankAcct") = partnerRow("BankAcct")
                partnersRow("BankVATAcct") = partnerRow("BankVATAcct")
                partnersRow("PriceGroup") = partnerRow("PriceGroup")
                partnersRow("Discount") = partnerRow("Discount")
                partnersRow("Type") = partnerRow("Type")
                partnersRow("UserID") = partnerRow("UserID")
                partnersRow("UserRealTime") = partnerRow("UserRealTime")
                partnersRow("Deleted") = partnerRow("Deleted")
                partnersRow("CardNumber") = partnerRow("CardNumber")
                partnersRow("Company2") = partnerRow("Company2")
                partnersRow("MOL2") = partnerRow("MOL2")
                partnersRow("Phone2") = partnerRow("Phone2")
                partnersRow("City2") = partnerRow("City2")
                partnersRow("Note1") = partnerRow("Note1")
                partnersRow("Note2") = partnerRow("Note2")

                partners.Rows.Add(partnersRow)
            Next

            ' The DataSet name supplies the Partners wrapper element, as in ExportItems.
            Dim dsPartners As New DataSet
            dsPartners.Tables.Add(partners)
            dsPartners.DataSetName = "Partners"


            partners.WriteXml(xmlWriter)
        End If
    End Sub

    ''' <summary>
    ''' Locations are read from the Objects table. Operation rows refer to them through ObjectID,
    ''' which is written as LocationID or LocationIDTo.
    ''' </summary>
    Private Sub ExportLocations(ByVal xmlWriter As XmlTextWriter)
        If inputData.Tables.Contains("Objects") AndAlso inputData.Tables("Objects").Rows.Count Then
            Dim locations As New DataTable("Location")
            locations.Columns.Add("ID", GetType(Integer))
            locations.Columns.Add("Code", GetType(String))
            locations.Columns.Add("Name", GetType(String))
            locations.Columns.Add("Deleted", GetType(Integer))
            locations.Columns.Add("PriceGroup", GetType(Integer))
            locations.Columns.Add("Name2", GetType(String))

            For Each locationRow As DataRow In inputData.Tables("Objects").Rows
                Dim locationsRow As DataRow = locations.NewRow()
                locationsRow("ID") = locationRow("ID")
                locationsRow("Code") = locationRow("Code")
                locationsRow("Name") = locationRow("Name")
                locationsRow("Deleted") = locationRow("Deleted")
                locationsRow("PriceGroup") = locationRow("PriceGroup")
                locationsRow("Name2") = locationRow("Name2")

                locations.Rows.Add(locationsRow)
            Next

            ' The DataSet name supplies the Locations wrapper element.
            Dim dsLocations As New DataSet
            dsLocations.Tables.Add(locations)
            dsLocations.DataSetName = "Locations"


            locations.WriteXml(xmlWriter)
        End If
    End Sub

    ''' <summary>
    ''' Password values are copied into the file exactly as the Users table stores them.
    ''' </summary>
    Private Sub ExportUsers(ByVal xmlWriter As XmlTextWriter)
        If inputData.Tables.Contains("Users") AndAlso inputData.Tables("Users").Rows.Count Then
            Dim users As New DataTable("User")
            users.Columns.Add("ID", GetType(Integer))
            users.Columns.Add("Code", GetType(String))
            users.Columns.Add("Name", GetType(String))
            users.Columns.Add("Password", GetType(String))
            users.Columns.Add("UserLevel", GetType(Integer))
            users.Columns.Add("Deleted", GetType(Integer))
            users.Columns.Add("CardNumber", GetType(String))
            users.Columns.Add("Name2", GetType(String))

            For Each userRow As DataRow In inputData.Tables("Users").Rows
                Dim usersRow As DataRow = users.NewRow()
                usersRow("ID") = userRow("ID")
                usersRow("Code") = userRow("Code")
                usersRow("Name") = userRow("Name")
                usersRow("Password") = userRow("Password")
                usersRow("UserLevel") = userRow("UserLevel")
                usersRow("Deleted") = userRow("Deleted")
                usersRow("CardNumber") = userRow("CardNumber")
                usersRow("Name2") = userRow("Name2")

                users.Rows.Add(usersRow)
            Next

            ' The DataSet name supplies the Users wrapper element.
            Dim dsUsers As New DataSet
            dsUsers.Tables.Add(users)
            dsUsers.DataSetName = "Users"


            users.WriteXml(xmlWriter)
        End If
    End Sub

    ''' <summary>
    ''' Consecutive rows sharing Acct and OperType form one document element, with header fields
    ''' taken from its first row and one Row per operation row. Grouping relies on row order alone,
    ''' so a document whose rows are not adjacent is written as several elements. For example, rows
    ''' (Acct 10, type 2), (10, 2), (11, 1) give a Sale with two Rows, then a Purchase with one Row.
    ''' </summary>
    Private Sub ExportOperations(ByVal xmlWriter As XmlTextWriter)
        If inputData.Tables.Contains("Operations") AndAlso inputData.Tables("Operations").Rows.Count Then
            'Export Operations root node
            xmlWriter.WriteStartElement("Operations")

            ' OperType 0 is not among the types the fill loads, so the first row always differs
            ' from these starting values.
            Dim prevAcct As Integer = 0 'Previous operation account
            Dim prevOperType As Integer = 0 'Previous operation type
            ' Stays True until a document is opened. No end tags are written before the first
            ' document, and none at the end if every row was type 8 or 42.
            Dim isFirst As Boolean = True

            For Each operRow As DataRow In inputData.Tables("Operations").Rows
                If prevAcct <> CInt(operRow("Acct")) OrElse prevOperType <> CInt(operRow("OperType")) Then
                    ' Type 8 and 42 rows never open a document, and since prevAcct and prevOperType
                    ' are not updated, every such row reaches this branch and is skipped. Type 8
                    ' rows serve only the transfer source lookup below; type 42 has no document
                    ' element to be written in.
                    If CInt(operRow("OperType")) = 8 OrElse CInt(operRow("OperType")) = 42 Then
                        Continue For
                    End If
                    ' Closes the Items element and then the previous document element before the
                    ' next document opens.
                    If Not isFirst Then
                        xmlWriter.WriteEndElement()
                        xmlWriter.WriteEndElement()
                    Else
                        isFirst = False
                    End If

                    prevAcct = CInt(operRow("Acct"))
                    prevOperType = CInt(operRow("OperType"))
                    ' Rows reaching this Select come from the loaded type list minus 8 and 42.
                    ' Only types 1, 2, 4, 7 and 34 arrive here, and each has its own element name.
                    Select Case prevOperType
                        Case 1
                            xmlWriter.WriteStartElement("Purchase")                      'Purchase operation
                        Case 2
                            xmlWriter.WriteStartElement("Sale")                          'Sale operation
                        Case 7
                            xmlWriter.WriteStartElement("Transfer")                      'Transfer operation
                        Case 34
                            xmlWriter.WriteStartElement("Refund")
                        Case 4
                            xmlWriter.WriteStartElement("Inventory")                     'Inventory operation
                        Case 3

                        Case 5

                        Case 6
                    End Select

                    ' Acct serves as the document number, and it is also the key that ties a
                    ' transfer to its source row.
                    xmlWriter.WriteElementString("Number", prevAcct.ToString) 'Operation document number
                    xmlWriter.WriteElementString("Date", CDate(operRow("Date")).ToString("yyyy-MM-ddTHH:mm:ss")) 'Operation date

                    ' Purchases, sales, inventories and refunds carry one partner and one
                    ' location; a transfer carries two locations instead.
                    If prevOperType <> 7 Then
                        xmlWriter.WriteElementString("PartnerID", operRow("PartnerID").ToString)
                        xmlWriter.WriteElementString("LocationID", operRow("ObjectID").ToString) 'Operation location
                    Else
                        ' The source location comes from the first type 8 row with the same Acct
                        ' anywhere in the table. A transfer therefore needs such a row within the
                        ' loaded range, or the (0) index throws.
                        xmlWriter.WriteElementString("LocationIDFrom", inputData.Tables("Operations").Select("Opertype = 8 AND Acct = " & prevAcct)(0)("ObjectID").ToString) 'Operation location From
                        ' The destination is the ObjectID of the type 7 row itself.
                        xmlWriter.WriteElementString("LocationIDTo", operRow("ObjectID").ToString) 'Operation location To
                    End If

                    xmlWriter.WriteElementString("OperatorID", operRow("OperatorID").ToString) 'Operation operator
                    xmlWriter.WriteElementString("UserID", operRow("UserID").ToString) 'Operation current user
                    xmlWriter.WriteElementString("Note", operRow("Note").ToString) 'Operation note
                    xmlWriter.WriteElementString("UserRealTime", CDate(operRow("UserRealTime")).ToString("yyyy-MM-ddTHH:mm:ss")) 'Operation date and time

                    ' Left open so that Row elements from this row and from later rows of the same
                    ' document are written inside it.
                    xmlWriter.WriteStartElement("Items") 'Operation goods root node 
                End If

                ' Written for every row that is not skipped, including the first row of each
                ' document.
                xmlWriter.WriteStartElement("Row") 'Operation row node
                xmlWriter.WriteElementString("GoodID", operRow("GoodID").ToString) 'Operation row good
                ' Numbers are written with the invariant culture, so decimal separators in the
                ' operation rows match the values that WriteXml writes.
                xmlWriter.WriteElementString("Qtty", Convert.ToString(operRow("Qtty"), CultureInfo.InvariantCulture)) 'Operation row quantity
                xmlWriter.WriteElementString("PriceIn", Convert.ToString(operRow("PriceIn"), CultureInfo.InvariantCulture)) 'Operation row Price In
                xmlWriter.WriteElementString("PriceOut", Convert.ToString(operRow("PriceOut"), CultureInfo.InvariantCulture)) 'Operation row Price Out
                xmlWriter.WriteElementString("VATIn", Convert.ToString(operRow("VATIn"), CultureInfo.InvariantCulture)) 'VAT of PriceIn
                xmlWriter.WriteElementString("VATOut", Convert.ToString(operRow("VATOut"), CultureInfo.InvariantCulture)) 'VAT of PriceOut
                xmlWriter.WriteElementString("Discount", Convert.ToString(operRow("Discount"), CultureInfo.InvariantCulture)) 'Operation row Discount
                xmlWriter.WriteEndElement() 'Operation row node end
            Next

            ' Closes the Items and document elements of the last document, where one was opened.
            ' The Operations element stays open until Export closes it.
            If Not isFirst Then
                xmlWriter.WriteEndElement() 'Operation goods root node end
                xmlWriter.WriteEndElement() 'Operation node end
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the relation pattern of ExportItems. Each payment's Type ID is replaced by the Name
    ''' of its PaymentTypes row, and Add throws if a Type has no match.
    ''' </summary>
    Private Sub ExportPayments(ByVal xmlWriter As XmlTextWriter)
        If inputData.Tables.Contains("Payments") AndAlso inputData.Tables.Contains("PaymentTypes") AndAlso _
        inputData.Tables("Payments").Rows.Count Then
            Dim relationParentCol As DataColumn = inputData.Tables("PaymentTypes").Columns("ID")
            Dim relationChildCol As DataColumn = inputData.Tables("Payments").Columns("Type")
            Dim paymentTypeRelation As New DataRelation("PaymentTypeRelation", relationParentCol, relationChildCol)
            inputData.Relations.Add(paymentTypeRelation)

            Dim payments As New DataTable("Payment")
            payments.Columns.Add("Acct", GetType(Integer))
            payments.Columns.Add("OperType", GetType(String))
            payments.Columns.Add("PartnerID", GetType(Integer))
            payments.Columns.Add("Qtty", GetType(Double))
            payments.Columns.Add("UserRealTime", GetType(DateTime))
            payments.Columns.Add("Type", GetType(String))
            payments.Columns.Add("UserID", GetType(String))

            For Each payRow As DataRow In inputData.Tables("Payments").Rows
                Dim paysRow As DataRow = payments.NewRow()
                paysRow("Acct") = payRow("Acct")
                ' Types with no case here, such as 7, 8 and 42, which the payments query loads,
                ' leave OperType as DBNull. Their Payment element then has no OperType child.
                Select Case CInt(payRow("OperType"))
                    Case 1
                        paysRow("OperType") = "Purchase"
                    Case 2
                        paysRow("OperType") = "Sale"
                    Case 4
                        paysRow("OperType") = "Inventory"
                    Case 34
                        paysRow("OperType") = "Refund"
                    Case 3

                End Select

                paysRow("PartnerID") = payRow("PartnerID")
                paysRow("Qtty") = payRow("Qtty")
                paysRow("UserRealTime") = payRow("UserRealTime")
                ' Writes the type's Name, not its ID; a null Type has no parent row, and this
                ' lookup then throws.
                paysRow("Type") = payRow.GetParentRow(paymentTypeRelation)("Name")
                paysRow("UserID") = payRow("UserID")

                payments.Rows.Add(paysRow)
            Next

            Dim dsPayments As New DataSet
            dsPayments.Tables.Add(payments)
            dsPayments.DataSetName = "Payments"

            ' The Operations element is still open when this runs, so Payments is written inside
            ' it whenever operations were exported.
            payments.WriteXml(xmlWriter)
        End If
    End Sub

    ''' <summary>
    ''' Loads the reference tables in full, then the operations and payments whose UserRealTime
    ''' falls within the range. The table names given here are the ones the writers test with
    ''' Tables.Contains, so a mismatch makes that section drop out of the file without any error.
    ''' </summary>
    Public Sub FillPurchaseInvoiceData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData
        Dim exportDS As New DataSet("Export")

        dbConnection.FillDataset("SELECT * FROM Goods", exportDS, {"Goods"})
        dbConnection.FillDataset("SELECT * FROM VATGroups", exportDS, {"VATGroups"})
        dbConnection.FillDataset("SELECT * FROM Partners", exportDS, {"Partners"})
        dbConnection.FillDataset("SELECT * FROM Objects", exportDS, {"Objects"})
        dbConnection.FillDataset("SELECT * FROM Users", exportDS, {"Users"})

        ' Extends dateTo to its last whole second. A dateTo at 00:00:00 gives an endTime of
        ' 23:59:59 that day, and the queries compare against it inclusively.
        Dim dTo As Date = dateTo.AddHours(23).AddMinutes(59)
        Dim endTime As Date = dTo.AddSeconds(59)

        ' With VATIncluded, prices go out as stored. Otherwise PriceIn and PriceOut are read with
        ' their VAT added; for example, PriceIn 10 and VATIn 2 export as PriceIn 12, while VATIn
        ' still exports as 2. The else branch also leaves out type 42.
        If VATIncluded Then
            ' The ? parameters are positional, so dateFrom and endTime must stay in this order.
            dbConnection.FillDataset("SELECT * FROM Operations WHERE OperType IN (1,2,4,7,8,34,42) AND UserRealTime >= ? AND UserRealTime <= ?", _
                                     exportDS, {"Operations"}, dateFrom, endTime)
        Else
            dbConnection.FillDataset("SELECT [ID], [OperType], [Acct], [GoodID], [PartnerID], [ObjectID], [OperatorID], [Qtty], [Sign], " & _
                                     "PriceIn + VATIn AS PriceIn, PriceOut + VATOut AS PriceOut, VATIn, VATOut, [Discount], [CurrencyID], " & _
                                     "[Date], [Lot], [LotID], [Note], [SrcDocID], [UserID], [UserRealTime] " & _
                                     "FROM operations WHERE OperType IN (1,2,4,7,8,34) AND UserRealTime >= ? AND UserRealTime <= ?",
                                     exportDS, {"Operations"}, dateFrom, endTime)


        End If
        ' Only payments with Mode 1 are loaded, over the same range and the type list that
        ' includes 42, whichever VAT branch ran.
        dbConnection.FillDataset("SELECT * FROM Payments WHERE OperType IN (1,2,4,7,8,34,42) AND Mode=1 AND UserRealTime >= ? AND UserRealTime <= ?", _
                                 exportDS, {"Payments"}, dateFrom, endTime)
        dbConnection.FillDataset("SELECT * FROM PaymentTypes", exportDS, {"PaymentTypes"})

        ' Replaces any earlier data with a DataSet that has no relations yet; ExportItems and
        ' ExportPayments add them during Export.
        inputData = exportDS

        ' A fresh object each fill; the end of the range is stored as passed, not extended to
        ' endTime.
        exportParams = New ExportParameters
        exportParams.exportStartDateTime = dateFrom
        exportParams.exportEndDateTime = dateTo
        ' The Users name of activeUserID becomes UserName in the header.
        exportParams.exportUserName = dbConnection.ExecuteScalar("SELECT Name FROM users WHERE ID = ?", activeUserID)


    End Sub

    ''' <summary>
    ''' Any exception is handed to WriteError with this location and is not rethrown, so callers get
    ''' no exception from a failed export.
    ''' </summary>
    Public Sub ExportData() Implements IAccountingExport.ExportData
        Try
            Export(exportParams)
        Catch ex As Exception
            WriteError(ex, "ExportTo1C_v2.ExportData")
        End Try
    End Sub

    ''' <summary>
    ''' This overload and the ones below have empty bodies, so calling them leaves inputData and
    ''' exportParams unchanged.
    ''' </summary>
    Public Sub FillPurchaseInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData

    End Sub

    Public Sub FillPurchaseReceiptData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillPurchaseReceiptData

    End Sub

    Public Sub FillPurchaseReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillPurchaseReceiptData

    End Sub

    Public Sub FillCreditNoteData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData

    End Sub

    Public Sub FillCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData

    End Sub

    Public Sub FillDebitNoteData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData

    End Sub

    Public Sub FillDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData

    End Sub

    Public Sub FillSaleInvoiceData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData

    End Sub

    Public Sub FillSaleInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData

    End Sub

    Public Sub FillSaleReceiptData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillSaleReceiptData

    End Sub

    Public Sub FillSaleReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillSaleReceiptData

    End Sub

    Public Sub FillReceivedCreditNoteData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillReceivedCreditNoteData

    End Sub

    Public Sub FillReceivedCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillReceivedCreditNoteData

    End Sub

    Public Sub FillReceivedDebitNoteData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillReceivedDebitNoteData

    End Sub

    Public Sub FillReceivedDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillReceivedDebitNoteData

    End Sub
End Class

''' <summary>
''' Carries the header values from the fill to Export: the requested range as passed and the
''' exporting user's name.
''' </summary>
Public Class ExportParameters
    Public exportStartDateTime As Date
    Public exportEndDateTime As Date
    Public exportUserName As String
End Class

End Namespace
