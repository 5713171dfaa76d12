' Helpers for the list-import form: they turn rejected preview rows into semicolon-separated text
' lines, commit the chosen import inside one database transaction, and convert spreadsheet cell
' text into the column numbers, display texts and IDs that the import stores. InsertImportData
' runs InsertPartnersData or InsertItemsData, depending on which radio button is checked, then
' saves revaluation dates for items and reports rejected records through a text file in the
' application data folder. The hasUnimportedNomenclatures flag links the row formatters with that
' reporting step. While it is False, the formatters prepend a header line. When it is True after
' the commit, the error file is offered instead of the success message. Most lookups go through
' Dictionary.GetResource, so texts and string comparisons follow the current language.
Imports System.IO
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Controls.ErrorReport
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.Resources
Namespace WarehousePro
Partial Public Class ImportListsForm
    Inherits Telbebex.Controls.MIForm

    'Хранилище настроек
    'Данни


    'Това е работната книга, която зареждаме при избор на файл.

    ''' <summary>
    ''' Следи информацията, която не може да бъде импортирана по стойка ни причина
    ''' </summary>
    ''' <param name="drUnimportedPartnerData">Информация за Обект партньори</param>
    Private Function GetUnimportedPartnerData(drUnimportedPartnerData As DataRow) As String

        ' Builds one report line for a rejected partner row. While no rejected record has yet been
        ' flagged, a header line of localized column captions comes first. Header entries and
        ' value entries are written in the same order, so adding, removing or moving a column
        ' means editing both halves and both country switches together.
        Dim strUnimportedPartnerData As String = String.Empty

        ' The header is added only while hasUnimportedNomenclatures is False, so only text built
        ' before that flag is set carries the caption line.
        If Not hasUnimportedNomenclatures Then
            strUnimportedPartnerData &= Dictionary.GetResource("strGroup") & "; "
            strUnimportedPartnerData &= Dictionary.GetResource("strCode") & "; "
            strUnimportedPartnerData &= Dictionary.GetResource("strCompany") & "; "
            strUnimportedPartnerData &= Dictionary.GetResource("strRPTMRP") & "; "
            strUnimportedPartnerData &= Dictionary.GetResource("strCity") & "; "
            strUnimportedPartnerData &= Dictionary.GetResource("strAddress") & "; "
            strUnimportedPartnerData &= Dictionary.GetResource("strPhone") & "; "
            strUnimportedPartnerData &= Dictionary.GetResource("strColumnFax") & "; "
            strUnimportedPartnerData &= Dictionary.GetResource("strEmail") & "; "

            ' Kazakhstan has three identification captions here, and every other country has two.
            ' This matches the extra BankVATName value written only for Kazakhstan in the value
            ' half.
            Select Case config.Country
                Case TCountry.Kazakhstan
                    strUnimportedPartnerData &= Dictionary.GetResource("strKazakhstanRNN") & "; "
                    strUnimportedPartnerData &= Dictionary.GetResource("strKazakhstanBIN") & "; "
                    strUnimportedPartnerData &= Dictionary.GetResource("strKazakhstanVATCertificate") & "; "
                Case Else
                    strUnimportedPartnerData &= Dictionary.GetResource("strIdentNumber") & "; "
                    strUnimportedPartnerData &= Dictionary.GetResource("strVATNumber") & "; "
            End Select

            strUnimportedPartnerData &= Dictionary.GetResource("strBankName") & "; "
            strUnimportedPartnerData &= Dictionary.GetResource("strRPTBankCode") & "; "
            strUnimportedPartnerData &= Dictionary.GetResource("strRPTAccount") & "; "
            strUnimportedPartnerData &= Dictionary.GetResource("strPriceGroup") & "; "

            strUnimportedPartnerData &= Dictionary.GetResource("strColumnDiscount") & "; "
            strUnimportedPartnerData &= Dictionary.GetResource("strIsPartnerVeryUsed") & "; "                                   'IsVeryUsed
            strUnimportedPartnerData &= Dictionary.GetResource("lblDays.Text") & "; "                                           'дни до плащане
            strUnimportedPartnerData &= Dictionary.GetResource("lblCardNo.Text") & "; "                                         'Номер на карта
            strUnimportedPartnerData &= Dictionary.GetResource("strType") & "; "

            strUnimportedPartnerData &= Dictionary.GetResource("strColumnDisplayCompany") & "; "                                'Name2
            strUnimportedPartnerData &= Dictionary.GetResource("strColumnDisplayMOL") & "; "                                    'Mol2
            strUnimportedPartnerData &= Dictionary.GetResource("strColumnDisplayCity") & "; "                                   'City2
            strUnimportedPartnerData &= Dictionary.GetResource("strColumnDisplayAddress") & "; "                                'Address2
            ' Phone2 ends without a separator because each country-specific entry below starts
            ' with "; ". A country with no case, such as one not listed, then still gives a line
            ' without a trailing separator.
            strUnimportedPartnerData &= Dictionary.GetResource("strColumnDisplayPhone")                                         'Phone2

            ' These per-country extras must match the UserField cases in the value switch further
            ' down. For example, Bulgaria adds three captions here and three UserField values
            ' there, while Macedonia adds two captions and two values.
            Select Case config.Country
                Case TCountry.Bulgaria
                    strUnimportedPartnerData &= "; " & Dictionary.GetResource("lblNote1.Text")                                  'ЕГН или ЕИК на получател
                    strUnimportedPartnerData &= "; " & Dictionary.GetResource("lblNote2.Text")                                  'БУЛСТАТ за ДДС на получателя
                    strUnimportedPartnerData &= "; " & Dictionary.GetResource("lblBirthday.Text")                               'UserField3
                Case TCountry.Greece, TCountry.Romania, TCountry.Serbia
                    strUnimportedPartnerData &= "; " & Dictionary.GetResource("lblBirthday.Text")                               'UserField3
                Case TCountry.Macedonia
                    strUnimportedPartnerData &= "; " & Dictionary.GetResource("strOccupation")                                  'occupation
                    strUnimportedPartnerData &= "; " & Dictionary.GetResource("lblNote2.Text")                                  'ДДС Номер
                Case TCountry.Kazakhstan
                    strUnimportedPartnerData &= "; " & Dictionary.GetResource("lblBirthday.Text")                               'UserField3
                Case TCountry.Russia, TCountry.Ukraine, TCountry.England
                    strUnimportedPartnerData &= "; " & Dictionary.GetResource("lblNote1.Text")                                  'ДДС Код на партнора
                    strUnimportedPartnerData &= "; " & Dictionary.GetResource("lblNote2.Text")                                  'Точка на достъп
            End Select

            ' The header line ends here. The value line that follows is returned without a newline
            ' of its own.
            strUnimportedPartnerData &= Environment.NewLine
        End If

        ' The Group column is optional in the source table. Writing " ; " when it is missing keeps
        ' every later value under its own caption.
        If drUnimportedPartnerData.Table.Columns.Contains("Group") Then
            strUnimportedPartnerData &= drUnimportedPartnerData("Group").ToString & "; "
        Else
            strUnimportedPartnerData &= " ; "
        End If

        ' All other columns are read by name, so the preview table must contain each of them.
        ' DataRow throws ArgumentException for an unknown column name.
        strUnimportedPartnerData &= drUnimportedPartnerData("Code").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("Name").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("MOL").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("City").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("Address").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("Phone").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("Fax").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("Email").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("Bulstat").ToString & "; "
        ' This value is written only for Kazakhstan, giving three identification values (Bulstat,
        ' BankVATName, VATNumber) against the three Kazakhstan captions.
        If config.Country = TCountry.Kazakhstan Then strUnimportedPartnerData &= drUnimportedPartnerData("BankVATName").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("VATNumber").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("BankName").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("BankCode").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("BankIBAN").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("PriceGroup").ToString & "; "

        strUnimportedPartnerData &= drUnimportedPartnerData("Discount").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("IsVeryUsed").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("PaymentDays").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("CardNumber").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("PartnerTypePreview").ToString & "; "

        strUnimportedPartnerData &= drUnimportedPartnerData("Name2").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("MOL2").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("City2").ToString & "; "
        strUnimportedPartnerData &= drUnimportedPartnerData("Address2").ToString & "; "
        ' As in the header, the last common value has no separator, and the country cases below
        ' prefix theirs with "; ". For Bulgaria the line ends "...; Phone2; UserField1;
        ' UserField2; UserField3".
        strUnimportedPartnerData &= drUnimportedPartnerData("Phone2").ToString

        ' Kazakhstan writes only UserField3 here, which matches the single birthday caption it
        ' gets in the header switch.
        Select Case config.Country
            Case TCountry.Bulgaria
                strUnimportedPartnerData &= "; " & drUnimportedPartnerData("UserField1").ToString
                strUnimportedPartnerData &= "; " & drUnimportedPartnerData("UserField2").ToString
                strUnimportedPartnerData &= "; " & drUnimportedPartnerData("UserField3").ToString                               'UserField3
            Case TCountry.Greece, TCountry.Kazakhstan, TCountry.Romania, TCountry.Serbia
                strUnimportedPartnerData &= "; " & drUnimportedPartnerData("UserField3").ToString                               'UserField3
            Case TCountry.Russia, TCountry.Macedonia, TCountry.Ukraine, TCountry.England
                strUnimportedPartnerData &= "; " & drUnimportedPartnerData("UserField1").ToString                               'UserField1
                strUnimportedPartnerData &= "; " & drUnimportedPartnerData("UserField2").ToString                               'UserField2
        End Select

        ' The result is either a header plus one value line, or just the value line, depending on
        ' the flag at the time of the call.
        Return strUnimportedPartnerData

    End Function

    ''' <summary>
    ''' Следи информацията, която не може да бъде импортирана по стойка ни причина
    ''' </summary>
    ''' <param name="drUnimportedItemData">Информация за Обект артикули</param>
    Private Function GetUnimportedItemData(drUnimportedItemData As DataRow) As String

        ' Builds the report line for a rejected item row, in the same way as the partner version.
        ' There is an optional header of captions while hasUnimportedNomenclatures is False,
        ' followed by a semicolon-separated value line in matching column order.
        Dim strUnimportedItemData As String = String.Empty

        ' The item header has no country-specific columns, so its caption count is fixed.
        If Not hasUnimportedNomenclatures Then
            strUnimportedItemData &= Dictionary.GetResource("strGroup") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strColumnNameItemCode") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strColumnNameItem") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strColumnBarcode1") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strColumnBarcode2") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strColumnBarcode3") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strCatalog1") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strColumnCatalog2") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strColumnCatalog3") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strDescription") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strColumnMeasure1") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strColumnMeasure2") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strColumnRatio") & "; "
            ' Eleven price captions (purchase, wholesale, retail, then groups 2 to 9) line up with
            ' the eleven values PriceIn and PriceOut1 to PriceOut10 written below.
            strUnimportedItemData &= Dictionary.GetResource("strColumnPriceIn") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strWholesalePrice") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strRetailPrice") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strPriceGroup2") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strPriceGroup3") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strPriceGroup4") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strPriceGroup5") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strPriceGroup6") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strPriceGroup7") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strPriceGroup8") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strPriceGroup9") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strColumnMinQtty") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strColumnNormalQtty") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strVATGroupExtended") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strIsItemVeryUsed") & "; "
            strUnimportedItemData &= Dictionary.GetResource("strColumnDisplayName") & "; "

            ' Twelve chain captions follow, in the same order as the twelve chain columns written
            ' at the end of the value line.
            strUnimportedItemData &= Dictionary.GetResource("lbMetro.Text") & "; "
            strUnimportedItemData &= Dictionary.GetResource("lbBilla.Text") & "; "
            strUnimportedItemData &= Dictionary.GetResource("lbKaufland.Text") & "; "
            strUnimportedItemData &= Dictionary.GetResource("lbKarfur.Text") & "; "
            strUnimportedItemData &= Dictionary.GetResource("lbBaumaks.Text") & "; "
            strUnimportedItemData &= Dictionary.GetResource("lbHit.Text") & "; "
            strUnimportedItemData &= Dictionary.GetResource("lbPiccadilly.Text") & "; "
            strUnimportedItemData &= Dictionary.GetResource("lbPlus.Text") & "; "
            strUnimportedItemData &= Dictionary.GetResource("lbMaxima.Text") & "; "
            strUnimportedItemData &= Dictionary.GetResource("lbMercator.Text") & "; "
            strUnimportedItemData &= Dictionary.GetResource("lbBricolage.Text") & "; "
            ' The last caption ends the header with a newline instead of a separator.
            strUnimportedItemData &= Dictionary.GetResource("lbPraktiker.Text") & Environment.NewLine

        End If

        ' A missing Group column gives an empty slot, so the values stay aligned with the
        ' captions.
        If drUnimportedItemData.Table.Columns.Contains("Group") Then
            strUnimportedItemData &= drUnimportedItemData("Group").ToString & "; "
        Else
            strUnimportedItemData &= " ; "
        End If

        strUnimportedItemData &= drUnimportedItemData("Code").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("Name").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("Barcode1").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("Barcode2").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("Barcode3").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("Catalog1").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("Catalog2").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("Catalog3").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("Description").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("Measure1").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("Measure2").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("Ratio").ToString & "; "
        ' PriceIn comes first, then PriceOut1 to PriceOut10. This order must match the price
        ' captions in the header.
        strUnimportedItemData &= drUnimportedItemData("PriceIn").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("PriceOut1").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("PriceOut2").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("PriceOut3").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("PriceOut4").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("PriceOut5").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("PriceOut6").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("PriceOut7").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("PriceOut8").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("PriceOut9").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("PriceOut10").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("MinQtty").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("NormalQtty").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("VATGroupText").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("IsVeryUsed").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("Name2").ToString & "; "

        ' Chain values are written in the same order as the chain captions above. Reordering
        ' either list shifts every value under the wrong caption.
        strUnimportedItemData &= drUnimportedItemData("chainMETRO").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("chainBilla").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("chainKaufland").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("chainCarrefour").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("chainBaumax").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("chainHIT").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("chainPiccadilly").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("chainPlus").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("chainMaxima").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("chainMercator").ToString & "; "
        strUnimportedItemData &= drUnimportedItemData("chainBricolage").ToString & "; "
        ' The final value has no trailing separator and no newline, so the caller decides how
        ' lines are joined.
        strUnimportedItemData &= drUnimportedItemData("chainPraktiker").ToString

        ' As with partners, the returned text starts with the header only if the flag was still
        ' False.
        Return strUnimportedItemData

    End Function

    ''' <summary>
    ''' Submits new imported values
    ''' Обновяване на импортираните данни
    ''' </summary>
    Private Sub InsertImportData()
        ' Both the insert step and the post-commit work sit inside one Try. Any failure reaches
        ' the handlers below, each of which calls RollBackTransaction and then reports the error.
        Try
            ' The transaction wraps the whole insert, so a failure part-way through a list leaves
            ' none of its rows written. If neither radio button is checked, an empty transaction
            ' is committed.
            dbApplication.BeginTransaction()
            If rdbPartners.Checked Then
                'Импорт на обект Партньори
                InsertPartnersData()
            ElseIf rdbItems.Checked Then
                'Импорт на обект Артикули
                InsertItemsData()

            End If
            ' Everything after this line runs after the commit. The revaluation dates and the
            ' error-file handling are not part of the import transaction.
            dbApplication.CommitTransaction()

            ' Only item imports record revaluation dates. A Revaluation object is created once and
            ' reused for every preview row.
            If rdbItems.Checked Then
                Dim objRevaluation As New Telbebex.Nomenclatures.Revaluation(dbApplication, config)
                For Each row As DataRow In dtPreview.Rows
                    ' A row whose NomenclatureID is 0 has no known ID at this point, so its
                    ' revaluation is saved by barcodes instead. Rows with an ID use the ID
                    ' overload.
                    If row.Field(Of Integer)("NomenclatureID") = 0 Then
                        ' A row with ID 0 and all three barcodes empty or Nothing gets no
                        ' revaluation date, because nothing identifies it.
                        If Not String.IsNullOrEmpty(row.Field(Of String)("Barcode1")) OrElse Not String.IsNullOrEmpty(row.Field(Of String)("Barcode2")) OrElse Not String.IsNullOrEmpty(row.Field(Of String)("Barcode3")) Then
                            objRevaluation.SaveRevaluationDate(row.Field(Of String)("Barcode1"), row.Field(Of String)("Barcode2"), row.Field(Of String)("Barcode3"))
                        End If
                    Else
                        objRevaluation.SaveRevaluationDate(row.Field(Of Integer)("NomenclatureID"))
                    End If
                Next

            End If

            ' When records were rejected, the success message is not shown. The user is offered
            ' the error report only if the temporary file exists. If that file is missing, no
            ' message appears at all.
            If hasUnimportedNomenclatures Then
                ' Both paths point to the application data folder: the final report name and the
                ' temporary file that rejected lines are expected in.
                Dim strFullFilePath As String = Path.Combine(GetApplicationDataPath(), "Import_Errors.txt")
                Dim strFullFileTempPath As String = Path.Combine(GetApplicationDataPath(), "TempImport_Errors.txt")

                If File.Exists(strFullFileTempPath) Then
                    ' RenameFile throws if a file with the new name already exists. The report
                    ' from an earlier import is therefore deleted first, so each run replaces it.
                    If File.Exists(strFullFilePath) Then
                        File.Delete(strFullFilePath)
                    End If
                    ' RenameFile takes only the new file name, not a full path. The file stays in
                    ' the same folder under the final name.
                    My.Computer.FileSystem.RenameFile(strFullFileTempPath, "Import_Errors.txt")
                    ' Only a Yes answer opens the report, in an external Notepad process. A No
                    ' answer leaves the file in place for later.
                    If MIMessageBox.Show(Dictionary.GetResource("strUnimportedElements"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Warning) = MIMessageBox.DialogResult.Yes Then
                        Process.Start("Notepad.exe", strFullFilePath)
                    End If
                End If
            Else
                ' This message is shown only when hasUnimportedNomenclatures is False, meaning no
                ' row was flagged as rejected.
                MIMessageBox.Show(Dictionary.GetResource("strSuccessfulImport"), Dictionary.GetResource("strImportCaption"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Information)
            End If

        Catch ex As DatabaseConnectionException
            ' A lost connection is logged under this method's name and shown as a generic
            ' no-connection warning rather than the exception text.
            dbApplication.RollBackTransaction()
            WriteError(ex, "ImportListsForm.InsertImportData")
            MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
        Catch ex As DatabaseNoSpaceException
            ' Running out of database space gets its own localized warning after the rollback and
            ' the log entry.
            dbApplication.RollBackTransaction()
            WriteError(ex, "ImportListsForm.InsertImportData")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
        Catch ex As DatabaseCorruptedException
            ' A corrupted-database error gets its own localized warning after the rollback and the
            ' log entry.
            dbApplication.RollBackTransaction()
            WriteError(ex, "ImportListsForm.InsertImportData")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
        Catch ex As ReplicationIdentityRangeException
            ' Exhausting a replication identity range gets its own localized warning.
            dbApplication.RollBackTransaction()
            WriteError(ex, "ImportListsForm.InsertImportData")
            MIMessageBox.Show(Dictionary.GetResource("strReplicationIdentityRangeException"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
        Catch ex As DatabaseTriggerMessageException
            dbApplication.RollBackTransaction()
            WriteError(ex, "ImportListsForm.InsertImportData")
            ' For trigger errors, the exception's own message is shown, so text raised by the
            ' database trigger reaches the user unchanged.
            MIMessageBox.Show(ex.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
        Catch ex As Exception
            ' Every handler calls RollBackTransaction. The database-specific handlers above
            ' also log and show a message.
            dbApplication.RollBackTransaction()
            ' Other exceptions go through ShowError with the generic import-error caption, instead
            ' of WriteError plus a message box.
            ShowError(ex, "ImportListsForm.InsertImportData", Dictionary.GetResource("strImportError"))
        End Try
    End Sub

    ''' <summary>
    ''' Проверка дали файла/workbook съдържа таблица с определено име
    ''' </summary>
    ''' <param name="sheetName">Име на таблицата</param>
    ''' <returns></returns>
    Private Function HasSheet(ByVal sheetName As String) As Boolean
        ' A sheet counts as present when WorksheetByName returns without throwing. Any exception
        ' gives False, including one from an unloaded objWorkbook, and not only a missing name.
        Try
            ' The result is discarded. Only whether the lookup throws decides the answer.
            Dim worksheet = objWorkbook.WorksheetByName(sheetName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Извлича номера на колона от Excel таблица
    ''' </summary>
    ''' <param name="colLetter">Буквата на колоната</param>
    ''' <returns>Номера на колоната</returns>
    Private Function GetColumnNumber(ByVal colLetter As String) As Integer
        ' Converts an Excel column letter to a 1-based number. Upper-casing first means "c" and
        ' "C" both give 3, because Asc("C") is 67 and 67 - 64 = 3.
        Dim column As String = colLetter.ToUpperInvariant
        ' Empty or whitespace-only input returns 0, which is outside the 1-based range of real
        ' columns. Two letters use base 26: "AB" gives 26 * (65 - 64) + (66 - 64) = 28, and "ZZ"
        ' gives 702.
        If colLetter.Trim <> String.Empty Then
            ' Letters A-Z
            If column.Length > 0 And column.Length < 2 Then
                'one letter only
                Return (Asc(CChar(column))) - 64
            Else
                'AA upto ZZ
                Return (26 * (Asc(column.Substring(0, 1)) - 64) + (Asc(column.Substring(1, 1)) - 64))
            End If

        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Maps the combo box position to an ImportMode. Indexes 0, 1 and 2 follow the order of the
    ''' combo items: Add, Replace, Ignore.
    ''' </summary>
    Private Function GetImportMode() As ImportMode

        Select Case cmbImportMode.SelectedIndex
            Case 0
                Return ImportMode.Add
            Case 1
                Return ImportMode.Replace
            Case 2
                Return ImportMode.Ignore
            ' Any other index, including -1 when nothing is selected, falls back to Add.
            Case Else
                Return ImportMode.Add
        End Select

    End Function

    ''' <summary>
    ''' Normalizes a "very used" cell to the localized Yes or No text, accepting either a number or
    ''' the Yes word itself.
    ''' </summary>
    Private Function GetIsVeryUsedValue(ByVal databaseValue As String) As String
        ' Numeric text counts as Yes only when it equals 1 or -1. For example "1" and "-1" give
        ' Yes, while "0" and "2" give No.
        If MINumericParse(databaseValue, 0) Then
            Dim numericValue As Double = CDbl(databaseValue)
            If numericValue = 1 OrElse numericValue = -1 Then
                Return Dictionary.GetResource("strYes")
            Else
                Return Dictionary.GetResource("strNot")
            End If
        ElseIf databaseValue.Trim.ToLowerInvariant = Dictionary.GetResource("strYes").ToLowerInvariant Then
            Return Dictionary.GetResource("strYes")
        Else
            Return Dictionary.GetResource("strNot")
        End If
    End Function

    ''' <summary>
    ''' Turns a numeric partner type cell into its localized name. Codes 1, 2 and 3 give deliverer,
    ''' client and tourist.
    ''' </summary>
    Private Function GetPartnerTypeValue(ByVal partnerType As String) As String

        ' Numeric values other than 1 to 3 fall to the universal type inside the Select, and
        ' non-numeric text reaches the same result through the Return below.
        If MINumericParse(partnerType, 0) Then
            Select Case CInt(partnerType)
                Case 1
                    Return Dictionary.GetResource("strRPTDeliverer")
                Case 2
                    Return Dictionary.GetResource("strRPTClient")
                Case 3
                    Return Dictionary.GetResource("strRPTTourist")
                Case Else
                    Return Dictionary.GetResource("strUniversalType")
            End Select
        End If

        Return Dictionary.GetResource("strUniversalType")

    End Function

    ''' <summary>
    ''' Converts a price-group cell to the stored integer. It accepts either a number from 1 to 12
    ''' or one of the localized price-group names.
    ''' </summary>
    Private Function GetPriceGroupValue(term As String) As Integer
        If MINumericParse(term, 0) Then
            Dim intNumber As Integer = CInt(term)
            ' Numbers 1 to 8 are shifted up by one, so 3 becomes 4 and 8 becomes 9. The cases for
            ' 9 to 12 handle the remaining values, so the Math.Min cap never changes a result.
            If intNumber >= 1 And intNumber <= 12 Then
                Select Case intNumber
                    Case 9 'Последна покупна от 9 на 11
                        Return 11
                    Case 10 'Последна покупна от 10 на 0
                        Return 0
                    Case 11 'Последна продажна от 11 на 1
                        Return 1
                    Case 12 'Последна продажна от 12 на 12
                        Return 12
                    Case Else
                        Return (Math.Min(CInt(term), 8) + 1)
                End Select
            Else
                ' Numbers outside 1 to 12, such as 0 or 13, get the PriceOut2 group, the same
                ' fallback used for unrecognized names.
                Return GoodPriceGroup.PriceOut2
            End If
        Else
            ' Text is matched exactly against the localized names strPriceGroup0 to
            ' strPriceGroup9. Each name maps to the PriceOut group one step higher, so
            ' strPriceGroup0 gives PriceOut1.
            Select Case term
                Case Dictionary.GetResource("strPriceGroup0")
                    Return GoodPriceGroup.PriceOut1
                Case Dictionary.GetResource("strPriceGroup1")
                    Return GoodPriceGroup.PriceOut2
                Case Dictionary.GetResource("strPriceGroup2")
                    Return GoodPriceGroup.PriceOut3
                Case Dictionary.GetResource("strPriceGroup3")
                    Return GoodPriceGroup.PriceOut4
                Case Dictionary.GetResource("strPriceGroup4")
                    Return GoodPriceGroup.PriceOut5
                Case Dictionary.GetResource("strPriceGroup5")
                    Return GoodPriceGroup.PriceOut6
                Case Dictionary.GetResource("strPriceGroup6")
                    Return GoodPriceGroup.PriceOut7
                Case Dictionary.GetResource("strPriceGroup7")
                    Return GoodPriceGroup.PriceOut8
                Case Dictionary.GetResource("strPriceGroup8")
                    Return GoodPriceGroup.PriceOut9
                Case Dictionary.GetResource("strPriceGroup9")
                    Return GoodPriceGroup.PriceOut10
                Case Dictionary.GetResource("strLastSalePrice")
                    Return 11 'TPriceGroup.LastSalePrice
                Case Dictionary.GetResource("strLastOfferPrice")
                    Return 12 'TPriceGroup.LastOfferPrice
                Case Else
                    ' Any text that matches none of the names, including an empty cell, gives
                    ' PriceOut2.
                    Return GoodPriceGroup.PriceOut2
            End Select
        End If
    End Function

    ''' <summary>
    ''' Determines VAT Group text
    ''' </summary>
    ''' <param name="VATPercent">VAT Percent</param>
    ''' <returns></returns>
    Private Function GetVATGroupTextValue(ByVal VATPercent As Double) As String
        ' The VAT percent is passed as a query parameter and compared for exact equality with
        ' VATValue. A value such as 19.999 does not match a stored 20.
        Dim query As String = "SELECT Name FROM vatgroups WHERE VATValue = ?"
        Dim result As Object = dbApplication.ExecuteScalar(query, VATPercent)

        ' When no group has this percent, the name of the group with ID 1 is returned without a
        ' percentage. This matches the ID 1 fallback in GetVATGroupID.
        If result Is Nothing Then
            query = "SELECT Name FROM vatgroups WHERE ID = 1"
            result = dbApplication.ExecuteScalar(query)
            Return CStr(result)
        Else
            ' A match gives the group name with the percent in brackets. For example, a group
            ' named "A" at 20 gives "A (20%)", with the number formatted for the current culture.
            Return String.Format("{0} ({1}%)", CStr(result), VATPercent.ToString)
        End If
    End Function

    ''' <summary>
    ''' Determines VAT Group ID
    ''' </summary>
    ''' <param name="VATPercent">VAT Percent</param>
    ''' <returns></returns>
    Private Function GetVATGroupID(ByVal VATPercent As Double) As Integer
        ' Looks up a VAT group by the same exact VATValue match as GetVATGroupTextValue, so both
        ' functions agree on which group a percent selects.
        Dim query As String = "SELECT ID FROM vatgroups WHERE VATValue = ?"
        Dim result As Object = dbApplication.ExecuteScalar(query, VATPercent)
        If result Is Nothing Then
            ' An unmatched percent falls back to group ID 1, the same group whose name
            ' GetVATGroupTextValue returns.
            Return 1
        Else
            Return CInt(result)
        End If
    End Function


End Class
End Namespace
