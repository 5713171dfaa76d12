' Keeps an autosaved XML draft of an operation's grid on disk and offers it back after the form is
' reopened. CreateNewFile names this session's draft from the current UTC seconds and starts a
' 30-second timer. On each tick SaveFile snapshots the grid into a DraftModel on the UI thread,
' and a background worker writes it: it first copies the previous XML to a hidden .tmp backup and
' removes that backup once the write completes. Later, DraftFileExists finds a leftover draft of
' the same operation type and records its paths; RestoreDataFromFile reads that draft, falls back
' to the .tmp copy, and otherwise marks the draft as damaged, and FillOperationGrid writes the
' restored rows back into the grid. The path fields are shared state, so DraftFileExists or
' CreateNewFile must run before the methods that read them.
Imports System.ComponentModel
Imports System.IO
Imports System.Linq
Imports System.Xml
Imports System.Xml.Serialization
Imports Telbebex.Common
Imports Telbebex.Controls

Namespace Operations
Public Class DraftCreator

    ''' <summary>
    ''' Milliseconds, so a draft is written at most once every 30 seconds while the timer runs.
    ''' </summary>
    Private Const intervalToUpdate As Integer = 30000
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, which is why SaveFile can read the
    ''' operation's DataTable directly.
    ''' </summary>
    Private WithEvents _draftTimer As Windows.Forms.Timer
    ''' <summary>
    ''' Set only by CreateNewFile; until then it is Nothing, and the worker checks for that before
    ''' writing.
    ''' </summary>
    Private _pathForSerialization As String
    ''' <summary>
    ''' Path of a leftover draft, set by DraftFileExists or DeleteAllDraftsByOperation and read by
    ''' the restore methods and RenameDamagedFile.
    ''' </summary>
    Private pathForDeserialization As String
    ''' <summary>
    ''' A bare file name with no directory, because RenameFile expects a name only;
    ''' RenameDamagedFile prefixes pathDirectory when it checks for existence.
    ''' </summary>
    Private pathForDamagedFile As String
    ''' <summary>
    ''' The .tmp twin of whichever draft path was set most recently. It is shared by saving (backup)
    ''' and restoring (fallback), and CreateNewFile, DraftFileExists and DeleteAllDraftsByOperation
    ''' all overwrite it.
    ''' </summary>
    Private pathForTemporaryFile As String
    Private pathDirectory As String
    ''' <summary>
    ''' Prefix "Operation_&lt;OperType&gt;_" that both names this type's drafts and matches them
    ''' when scanning.
    ''' </summary>
    Private pathOperType As String
    ''' <summary>
    ''' Whole seconds since 1970-01-01 UTC. It is used in the file name, as FormID, and in the .dat
    ''' name that DeleteFile removes.
    ''' </summary>
    Private pathTimeUtc As Double
    ''' <summary>
    ''' Rebuilt by FillDraft on the UI thread before each save; the worker only serializes it.
    ''' </summary>
    Private xmlDraftFile As DraftModel
    Private operation As operations
    Private WithEvents backgroundWorkerForSave As BackgroundWorker
    ''' <summary>
    ''' When True, lot columns and the rows of the second table in OperationLots are saved and
    ''' restored too.
    ''' </summary>
    Private lotActive As Boolean

    ReadOnly Property Timer As Windows.Forms.Timer
        Get
            Return _draftTimer
        End Get
    End Property

    ReadOnly Property SerializationPath As String
        Get
            Return _pathForSerialization
        End Get
    End Property

    ''' <summary>
    ''' The operation is held for the object's lifetime, and its OperationTable is the grid read by
    ''' FillDraft and written by FillOperationGrid. CreateDirectory does nothing when the folder
    ''' already exists.
    ''' </summary>
    Sub New(ByRef m_operation As operations, isLotActive As Boolean)
        operation = m_operation
        lotActive = isLotActive
        ' Drafts are kept per database and per user. The trailing separator matters because
        ' RenameDamagedFile joins this path to a bare file name.
        pathDirectory = Path.Combine(Serialization.SerializationFolder, Serialization.DatabaseName, CType(operation.Config.ActiveUserID, String)) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(pathDirectory)
        pathOperType = String.Format("Operation_{0}_", operation.OperType)

        ' The timer is created stopped; CreateNewFile starts it.
        _draftTimer = New Windows.Forms.Timer With {.Interval = intervalToUpdate}
        backgroundWorkerForSave = New BackgroundWorker With {.WorkerSupportsCancellation = True}
        xmlDraftFile = New DraftModel
    End Sub

    ''' <summary>
    ''' Stops the timer first so no tick can begin a new save while the method waits. The DoEvents
    ''' loop keeps messages pumping so the worker's completion, which is posted to the UI thread,
    ''' can clear IsBusy. No other member should be called afterwards, because the timer and worker
    ''' are set to Nothing.
    ''' </summary>
    Sub Dispose()
        _draftTimer.Stop()
        _draftTimer.Dispose()
        _draftTimer = Nothing
        backgroundWorkerForSave.CancelAsync()
        While backgroundWorkerForSave.IsBusy
            Application.DoEvents()
        End While
        backgroundWorkerForSave.Dispose()
        backgroundWorkerForSave = Nothing
        xmlDraftFile = Nothing
    End Sub

    ''' <summary>
    ''' Returns on the first file whose name contains the prefix and is not a backup, and stores its
    ''' paths for RestoreDataFromFile. GetFiles does not guarantee an order, so with several
    ''' leftover drafts the choice among them is not fixed.
    ''' </summary>
    Public Function DraftFileExists() As Boolean
        Dim directory As New DirectoryInfo(pathDirectory)
        Dim filesInfoArray As FileInfo() = directory.GetFiles()
        For n As Integer = 0 To filesInfoArray.Count() - 1
            ' The EndsWith check skips the .tmp backups. Damaged files do not match either,
            ' because their prefix has been replaced.
            If filesInfoArray(n).Name.Contains(pathOperType) AndAlso Not filesInfoArray(n).Name.EndsWith("tmp") Then
                pathForDeserialization = Path.Combine(directory.ToString(), filesInfoArray(n).Name)
                ' For example, with prefix "Operation_5_", the file "Operation_5_1700000000.xml"
                ' becomes "Operation_Damaged_1700000000.xml".
                pathForDamagedFile = filesInfoArray(n).Name.Replace(pathOperType, "Operation_Damaged_")
                pathForTemporaryFile = pathForDeserialization.Replace(".xml", ".tmp")
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Removes every draft of this operation type together with its .tmp twin. A failure on one
    ''' file is logged and the loop continues. Afterwards the shared path fields point at the last
    ''' file handled.
    ''' </summary>
    Public Sub DeleteAllDraftsByOperation()
        Dim directory As DirectoryInfo = New DirectoryInfo(pathDirectory)
        Dim filesInfoArray As FileInfo() = directory.GetFiles()

        For n As Integer = 0 To filesInfoArray.Count() - 1
            If filesInfoArray(n).Name.Contains(pathOperType) AndAlso Not filesInfoArray(n).Name.EndsWith("tmp") Then
                pathForDeserialization = Path.Combine(directory.ToString(), filesInfoArray(n).Name)
                pathForTemporaryFile = pathForDeserialization.Replace(".xml", ".tmp")
                Try
                    If File.Exists(pathForTemporaryFile) Then
                        File.Delete(pathForTemporaryFile)
                    End If

                    If File.Exists(pathForDeserialization) Then
                        File.Delete(pathForDeserialization)
                    End If
                Catch ex As Exception
                    WriteError(ex, "DraftCreator.DeleteAllDraftsByOperation")
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Example: at 1700000000 seconds the draft becomes "&lt;dir&gt;Operation_5_1700000000.xml" and
    ''' its backup "...1700000000.tmp". A repeat call switches to a new file without restarting the
    ''' running timer's interval.
    ''' </summary>
    Sub CreateNewFile()
        ' DateTime subtraction ignores Kind, so subtracting this Unspecified value from UtcNow
        ' yields seconds since the Unix epoch.
        Dim startTime = New DateTime(1970, 1, 1, 0, 0, 0)
        ' Floor drops the fraction, so two files created within the same second get the same name.
        pathTimeUtc = Math.Floor((DateTime.UtcNow - (startTime)).TotalSeconds)
        _pathForSerialization = Path.Combine(pathDirectory, String.Format("{0}{1}.xml", pathOperType, pathTimeUtc))
        pathForTemporaryFile = _pathForSerialization.Replace(".xml", ".tmp")
        If Not _draftTimer.Enabled Then _draftTimer.Start()
    End Sub

    Sub SaveFile()
        ' Nothing is saved until the first grid row holds a nonzero GoodID, so an untouched form
        ' writes no draft. Rows(0) requires the table to have at least one row.
        If Not IsDBNull(operation.OperationTable.Rows(0)("GoodID")) AndAlso CType(operation.OperationTable.Rows(0)("GoodID"), Integer) <> 0 Then
            ' The snapshot is taken here on the UI thread because it reads the grid's DataTable.
            ' The worker only writes the finished DraftModel to disk.
            ' If the previous save is still running, no snapshot is taken. The next tick,
            ' 30 s later, writes a newer one.
            If Not backgroundWorkerForSave.IsBusy Then
                FillDraft()
                backgroundWorkerForSave.RunWorkerAsync()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stops autosaving, then removes this session's XML, its .dat companion and its backup. Each
    ''' delete is guarded so a failure is logged rather than thrown.
    ''' </summary>
    Sub DeleteFile()
        _draftTimer.Stop()

        If File.Exists(_pathForSerialization) Then
            Try
                File.Delete(_pathForSerialization)
                ' Runs only when the XML existed and its delete succeeded. The name is
                ' GetSerializationFileName followed by the same seconds value used in the XML
                ' name.
                Serialization.Delete($"{operation.GetSerializationFileName()}{pathTimeUtc}.dat")
            Catch ex As Exception
                WriteError(ex, "DraftCreator.DeleteFile")
            End Try
        End If

        If File.Exists(pathForTemporaryFile) Then
            Try
                File.Delete(pathForTemporaryFile)
            Catch ex As Exception
                WriteError(ex, "DraftCreator.DeleteFile")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' On success the draft and any backup are deleted, so a draft is offered only once. Callers
    ''' must handle Nothing, which is returned after both reads fail.
    ''' </summary>
    Function RestoreDataFromFile() As DraftModel
        Try
            ' OpenFile throws when the file is missing, holds malformed XML or deserializes to
            ' Nothing; each case goes to the Catch.
            Dim oldDraft As DraftModel = DirectCast(OpenFile(pathForDeserialization), DraftModel)
            If File.Exists(pathForTemporaryFile) Then
                File.Delete(pathForTemporaryFile)
            End If
            If File.Exists(pathForDeserialization) Then
                File.Delete(pathForDeserialization)
            End If
            Return oldDraft
        Catch ex As Exception
            ' A .tmp survives only when a save stopped between copying and deleting it, so it
            ' holds the draft as it was before that save.
            If File.Exists(pathForTemporaryFile) Then
                Return RestoreDataFromTemporaryFile()
            Else
                'The file opening is not successful, so rename it to "operation_Damaged"
                RenameDamagedFile()
                WriteError(ex, "OperationsForm.ReadSerializationFile")
                MIMessageBox.Show(operation.GetResourceString("strRestoringFailed"), operation.GetResourceString("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
                Return Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Second attempt, using the backup. On success both files are removed; on failure the draft is
    ''' renamed or deleted, the user is warned, and Nothing is returned.
    ''' </summary>
    Private Function RestoreDataFromTemporaryFile() As DraftModel
        Try
            Dim tempDraft As DraftModel = DirectCast(OpenFile(pathForTemporaryFile), DraftModel)
            If File.Exists(pathForTemporaryFile) Then
                File.Delete(pathForTemporaryFile)
            End If
            If File.Exists(pathForDeserialization) Then
                File.Delete(pathForDeserialization)
            End If
            Return tempDraft
        Catch ex As Exception
            RenameDamagedFile()
            WriteError(ex, "OperationsForm.ReadSerializationFile")
            MIMessageBox.Show(operation.GetResourceString("strRestoringFailed"), operation.GetResourceString("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Keeps at most one damaged copy per name. If none exists, the unreadable draft is renamed,
    ''' which stops DraftFileExists from finding it again; otherwise the draft and its backup are
    ''' deleted instead. The rename branch leaves any .tmp in place.
    ''' </summary>
    Sub RenameDamagedFile()
        If Not File.Exists(pathDirectory & pathForDamagedFile) Then
            My.Computer.FileSystem.RenameFile(pathForDeserialization, pathForDamagedFile)
        Else
            If File.Exists(pathForTemporaryFile) Then
                File.Delete(pathForTemporaryFile)
            End If
            If File.Exists(pathForDeserialization) Then
                File.Delete(pathForDeserialization)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The Using block closes the stream before the caller deletes the file. The DraftModel created
    ''' beforehand is always replaced by the deserialized one or by an exception.
    ''' </summary>
    Function OpenFile(path As String) As Object
        Dim xmlSerializer As New XmlSerializer(GetType(DraftModel))
        Dim readDraft As New DraftModel
        Using fs As FileStream = File.OpenRead(path)
            readDraft = DirectCast(xmlSerializer.Deserialize(fs), DraftModel)
            If readDraft Is Nothing Then Throw New Exception("Draft.xml is nothing")
        End Using
        Return readDraft
    End Function

    ''' <summary>
    ''' Writes draft row n into grid row n, so row n must exist when it is reached. The loop relies
    ''' on AddEmptyRow, called after each row, to provide the next one, and on CalculateTotal to
    ''' refresh totals as rows arrive.
    ''' </summary>
    Function FillOperationGrid(model As DraftModel) As operations
        For n As Integer = 0 To model.SerializationDataTable.Count - 1
            operation.OperationTable.Rows(n)("Acct") = model.SerializationDataTable(n).Acct
            operation.OperationTable.Rows(n)("Barcode1") = model.SerializationDataTable(n).Barcode
            operation.OperationTable.Rows(n)("Catalog1") = model.SerializationDataTable(n).Catalog1
            operation.OperationTable.Rows(n)("Code") = model.SerializationDataTable(n).Code
            operation.OperationTable.Rows(n)("Currency") = model.SerializationDataTable(n).Currency
            operation.OperationTable.Rows(n)("CurrencyID") = model.SerializationDataTable(n).CurrencyID
            operation.OperationTable.Rows(n)("CurrencyRate") = model.SerializationDataTable(n).CurrencyRate
            operation.OperationTable.Rows(n)("Discount") = model.SerializationDataTable(n).Discount
            operation.OperationTable.Rows(n)("FixedPrice") = model.SerializationDataTable(n).FixedPrice
            operation.OperationTable.Rows(n)("GoodID") = model.SerializationDataTable(n).GoodID
            operation.OperationTable.Rows(n)("GoodType") = model.SerializationDataTable(n).GoodType
            operation.OperationTable.Rows(n)("IsFixedPrice") = model.SerializationDataTable(n).IsFixedPrice
            operation.OperationTable.Rows(n)("IsRecipe") = model.SerializationDataTable(n).IsRecipe
            operation.OperationTable.Rows(n)("ItemRatio") = model.SerializationDataTable(n).ItemRatio
            operation.OperationTable.Rows(n)("Measure") = model.SerializationDataTable(n).Measure
            operation.OperationTable.Rows(n)("Name") = model.SerializationDataTable(n).Name
            operation.OperationTable.Rows(n)("Note") = model.SerializationDataTable(n).Note
            operation.OperationTable.Rows(n)("OriginalName") = model.SerializationDataTable(n).OriginalName
            operation.OperationTable.Rows(n)("OriginalPriceIn") = model.SerializationDataTable(n).OriginalPriceIn
            operation.OperationTable.Rows(n)("OriginalPriceOut") = model.SerializationDataTable(n).OriginalPriceOut
            operation.OperationTable.Rows(n)("PaintDuplicate") = model.SerializationDataTable(n).PaintDuplicate
            operation.OperationTable.Rows(n)("PriceIn") = model.SerializationDataTable(n).PriceIn
            operation.OperationTable.Rows(n)("PriceOut") = model.SerializationDataTable(n).PriceOut
            operation.OperationTable.Rows(n)("Quantity") = model.SerializationDataTable(n).Quantity
            operation.OperationTable.Rows(n)("SortIndex") = model.SerializationDataTable(n).SortIndex
            operation.OperationTable.Rows(n)("StoreQuantity") = model.SerializationDataTable(n).StoreQuantity
            operation.OperationTable.Rows(n)("VATFlag") = model.SerializationDataTable(n).VATFlag
            operation.OperationTable.Rows(n)("VATValue") = model.SerializationDataTable(n).VATValue

            ' Excise and Serial are decoded from Base64 into UTF-8 text, so the stored values must
            ' be valid Base64 or the conversion throws.
            If Not IsDBNull(model.SerializationDataTable(n).LabeledItem) AndAlso Not IsNothing(model.SerializationDataTable(n).LabeledItem) Then
                operation.OperationTable.Rows(n)("LabeledItem") = New Common.CommonModule.TLabeledItemType With {
                    .BarcodeType = model.SerializationDataTable(n).LabeledItem.BarcodeType,
                    .Excise = Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(model.SerializationDataTable(n).LabeledItem.Excise)),
                    .GTIN = model.SerializationDataTable(n).LabeledItem.GTIN,
                    .LabelType = model.SerializationDataTable(n).LabeledItem.LabelType,
                    .MRP = model.SerializationDataTable(n).LabeledItem.MRP,
                    .Prefix = model.SerializationDataTable(n).LabeledItem.Prefix,
                    .Serial = Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(model.SerializationDataTable(n).LabeledItem.Serial))}
            End If

            If lotActive Then
                operation.OperationTable.Rows(n)("LotName") = model.SerializationDataTable(n).LotName
                operation.OperationTable.Rows(n)("LotID") = model.SerializationDataTable(n).LotID

                ' Lot details go to the same index n in table 1 of OperationLots, and only when
                ' that table already has rows. It then needs at least as many rows as the draft.
                If operation.OperationLots.Tables(1).Rows.Count > 0 Then
                    operation.OperationLots.Tables(1).Rows(n)("SerialNo") = model.SerializationDataTable(n).SerialNo
                    operation.OperationLots.Tables(1).Rows(n)("EndDate") = model.SerializationDataTable(n).EndDate
                    operation.OperationLots.Tables(1).Rows(n)("ProductionDate") = model.SerializationDataTable(n).ProductionDate
                    operation.OperationLots.Tables(1).Rows(n)("Location") = model.SerializationDataTable(n).Location
                End If
            End If

            operation.AddEmptyRow()
            operation.CalculateTotal()
        Next

        Return operation
    End Function

    ''' <summary>
    ''' A new model on each save keeps rows from earlier snapshots from piling up in
    ''' SerializationDataTable.
    ''' </summary>
    Private Sub FillDraft()
        xmlDraftFile = New DraftModel
        xmlDraftFile.FormID = pathTimeUtc

        ' For a Transfer, the partner slot holds the destination read from the ObjectToID property
        ' by reflection. If that property is absent, pInfo is Nothing and GetValue throws.
        If TypeOf (operation) Is Transfer Then
            xmlDraftFile.SerializationObjectID = operation.ObjectID
            Dim pInfo As Reflection.PropertyInfo = operation.GetType.GetProperty("ObjectToID")
            xmlDraftFile.SerializationPartnerID = System.Convert.ToInt32(pInfo.GetValue(operation, Nothing))
        Else
            xmlDraftFile.SerializationPartnerID = operation.PartnerID
            xmlDraftFile.SerializationObjectID = operation.ObjectID
        End If

        xmlDraftFile.SerializationOperatorID = operation.OperatorID

        For n = 0 To operation.OperationTable.Rows.Count - 1
            ' Stops at the first row whose GoodID is DBNull or 0, so only the leading filled rows
            ' are saved and any rows after a blank one are left out.
            If CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("GoodID")) = True, 0, operation.OperationTable.Rows(n)("GoodID")), Integer) = 0 Then Exit For

            Dim serializationDTRow As New SerializationDTRow
            ' Each DBNull becomes 0, an empty string or False, so restored rows carry these
            ' defaults rather than DBNull.
            serializationDTRow.Acct = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("Acct")), 0, operation.OperationTable.Rows(n)("Acct")), Integer)
            serializationDTRow.Barcode = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("Barcode1")), String.Empty, operation.OperationTable.Rows(n)("Barcode1")), String)
            serializationDTRow.Catalog1 = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("Catalog1")), String.Empty, operation.OperationTable.Rows(n)("Catalog1")), String)
            serializationDTRow.Code = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("Code")), String.Empty, operation.OperationTable.Rows(n)("Code")), String)
            serializationDTRow.Currency = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("Currency")), String.Empty, operation.OperationTable.Rows(n)("Currency")), String)
            serializationDTRow.CurrencyID = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("CurrencyID")), 0, operation.OperationTable.Rows(n)("CurrencyID")), Long)
            serializationDTRow.CurrencyRate = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("CurrencyRate")), 0, operation.OperationTable.Rows(n)("CurrencyRate")), Double)
            serializationDTRow.Discount = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("Discount")), 0, operation.OperationTable.Rows(n)("Discount")), Double)
            serializationDTRow.FixedPrice = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("FixedPrice")), 0, operation.OperationTable.Rows(n)("FixedPrice")), Double)
            serializationDTRow.GoodID = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("GoodID")), 0, operation.OperationTable.Rows(n)("GoodID")), Integer)
            serializationDTRow.GoodType = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("GoodType")), 0, operation.OperationTable.Rows(n)("GoodType")), Integer)
            serializationDTRow.IsFixedPrice = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("IsFixedPrice")), False, operation.OperationTable.Rows(n)("IsFixedPrice")), Boolean)
            serializationDTRow.IsRecipe = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("IsRecipe")), False, operation.OperationTable.Rows(n)("IsRecipe")), Boolean)
            serializationDTRow.ItemRatio = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("ItemRatio")), 0, operation.OperationTable.Rows(n)("ItemRatio")), Integer)
            serializationDTRow.Measure = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("Measure")), String.Empty, operation.OperationTable.Rows(n)("Measure")), String)
            serializationDTRow.Name = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("Name")), String.Empty, operation.OperationTable.Rows(n)("Name")), String)
            serializationDTRow.Note = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("Note")), String.Empty, operation.OperationTable.Rows(n)("Note")), String)
            serializationDTRow.OriginalName = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("OriginalName")), String.Empty, operation.OperationTable.Rows(n)("OriginalName")), String)
            serializationDTRow.OriginalPriceIn = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("OriginalPriceIn")), 0, operation.OperationTable.Rows(n)("OriginalPriceIn")), Double)
            serializationDTRow.OriginalPriceOut = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("OriginalPriceOut")), 0, operation.OperationTable.Rows(n)("OriginalPriceOut")), Double)
            serializationDTRow.PaintDuplicate = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("PaintDuplicate")), False, operation.OperationTable.Rows(n)("PaintDuplicate")), Boolean)
            serializationDTRow.PriceIn = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("PriceIn")), 0, operation.OperationTable.Rows(n)("PriceIn")), Double)
            serializationDTRow.PriceOut = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("PriceOut")), 0, operation.OperationTable.Rows(n)("PriceOut")), Double)
            serializationDTRow.Quantity = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("Quantity")), 0, operation.OperationTable.Rows(n)("Quantity")), Double)
            serializationDTRow.RowNumber = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("RowNumber")), 0, operation.OperationTable.Rows(n)("RowNumber")), Integer)
            serializationDTRow.SortIndex = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("SortIndex")), 0, operation.OperationTable.Rows(n)("SortIndex")), Integer)
            serializationDTRow.StoreQuantity = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("StoreQuantity")), 0, operation.OperationTable.Rows(n)("StoreQuantity")), Double)
            serializationDTRow.VATFlag = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("VATFlag")), 0, operation.OperationTable.Rows(n)("VATFlag")), Integer)
            serializationDTRow.VATValue = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("VATValue")), 0, operation.OperationTable.Rows(n)("VATValue")), Double)

            Dim labeledItem As New SerializationDetailsLabeledItemType()
            ' The cast assumes the column holds a TLabeledItemType whenever it is not DBNull.
            If Not IsDBNull(operation.OperationTable.Rows(n)("LabeledItem")) Then
                labeledItem.BarcodeType = CType(operation.OperationTable.Rows(n)("LabeledItem"), Common.CommonModule.TLabeledItemType).BarcodeType
                labeledItem.Excise = CType(operation.OperationTable.Rows(n)("LabeledItem"), Common.CommonModule.TLabeledItemType).Excise
                labeledItem.GTIN = CType(operation.OperationTable.Rows(n)("LabeledItem"), Common.CommonModule.TLabeledItemType).GTIN
                labeledItem.LabelType = CType(operation.OperationTable.Rows(n)("LabeledItem"), Common.CommonModule.TLabeledItemType).LabelType
                labeledItem.MRP = CType(operation.OperationTable.Rows(n)("LabeledItem"), Common.CommonModule.TLabeledItemType).MRP
                labeledItem.Prefix = CType(operation.OperationTable.Rows(n)("LabeledItem"), Common.CommonModule.TLabeledItemType).Prefix
                labeledItem.Serial = CType(operation.OperationTable.Rows(n)("LabeledItem"), Common.CommonModule.TLabeledItemType).Serial
                ' Items of unknown label type are not stored, which leaves LabeledItem as Nothing;
                ' FillOperationGrid's IsNothing check then skips it.
                If labeledItem.LabelType <> eLabeledItemsType.LItemUnknown Then
                    serializationDTRow.LabeledItem = labeledItem
                End If
            End If

            If lotActive Then
                serializationDTRow.LotName = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("LotName")), String.Empty, operation.OperationTable.Rows(n)("LotName")), String)
                serializationDTRow.LotID = CType(IIf(IsDBNull(operation.OperationTable.Rows(n)("LotID")), 0, operation.OperationTable.Rows(n)("LotID")), Integer)

                If operation.OperationLots.Tables(1).Rows.Count > 0 Then
                    serializationDTRow.OperationID = CType(IIf(IsDBNull(operation.OperationLots.Tables(1).Rows(n)("OperationID")), 0, operation.OperationLots.Tables(1).Rows(n)("OperationID")), Integer)
                    serializationDTRow.LotGoodID = CType(IIf(IsDBNull(operation.OperationLots.Tables(1).Rows(n)("GoodID")), 0, operation.OperationLots.Tables(1).Rows(n)("GoodID")), Integer)
                    serializationDTRow.SerialNo = CType(IIf(IsDBNull(operation.OperationLots.Tables(1).Rows(n)("SerialNo")), String.Empty, operation.OperationLots.Tables(1).Rows(n)("SerialNo")), String)
                    ' A DBNull date becomes the default Date value, and FillOperationGrid writes
                    ' that value back rather than DBNull.
                    serializationDTRow.EndDate = CType(IIf(IsDBNull(operation.OperationLots.Tables(1).Rows(n)("EndDate")), Nothing, operation.OperationLots.Tables(1).Rows(n)("EndDate")), Date)
                    serializationDTRow.ProductionDate = CType(IIf(IsDBNull(operation.OperationLots.Tables(1).Rows(n)("ProductionDate")), Nothing, operation.OperationLots.Tables(1).Rows(n)("ProductionDate")), Date)
                    serializationDTRow.Location = CType(IIf(IsDBNull(operation.OperationLots.Tables(1).Rows(n)("Location")), String.Empty, operation.OperationLots.Tables(1).Rows(n)("Location")), String)
                End If
            End If

            xmlDraftFile.SerializationDataTable.Add(serializationDTRow)
        Next
    End Sub

#Region "Handles"
    ''' <summary>
    ''' Fires every 30 seconds on the UI thread while the timer runs.
    ''' </summary>
    Private Sub SerializationTimer_Tick(sender As Object, e As EventArgs) Handles _draftTimer.Tick
        SaveFile()
    End Sub
    ''' <summary>
    ''' Runs on a pool thread and touches only files and the finished snapshot. The order is backup,
    ''' overwrite, then remove the backup. If the write is interrupted, the .tmp remains and
    ''' RestoreDataFromTemporaryFile can recover the previous draft.
    ''' </summary>
    Private Sub BackgroundWorkerForSave_DoWork(sender As Object, e As DoWorkEventArgs) Handles backgroundWorkerForSave.DoWork
        If _pathForSerialization IsNot Nothing Then
            If File.Exists(_pathForSerialization) Then
                ' The True argument overwrites a backup left by an earlier interrupted save, and
                ' the Hidden attribute keeps the backup out of normal folder views.
                My.Computer.FileSystem.CopyFile(_pathForSerialization, pathForTemporaryFile, True)
                File.SetAttributes(pathForTemporaryFile, IO.FileAttributes.Hidden)
            End If

            Dim xmlSerializer As New XmlSerializer(GetType(DraftModel))
            ' FileMode.Create truncates the existing draft, so until serialization ends the XML is
            ' incomplete and only the .tmp holds a whole copy.
            Using fs As FileStream = File.Open(_pathForSerialization, FileMode.Create, FileAccess.Write)
                xmlSerializer.Serialize(fs, xmlDraftFile)
            End Using

            If File.Exists(pathForTemporaryFile) Then
                File.Delete(pathForTemporaryFile)
            End If
        End If
    End Sub
#End Region

End Class
End Namespace
