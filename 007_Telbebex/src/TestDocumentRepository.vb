''' <summary>
''' Test source that always returns the same sample sales invoice, built from the JSON text below
''' rather than from stored data.
''' </summary>
Public Class TestDocumentRepository
    Implements IDocumentsRepository
    ''' <summary>
    ''' Parses the text on every call, so each caller gets its own DocumentDto and changes made to
    ''' one result do not carry into the next call.
    ''' </summary>
    Public Function GetDocument() As DocumentDto Implements IDocumentsRepository.GetDocument
        ' Left without a starting value because the Try and the Catch branches each assign it, so
        ' it always holds an object by the time Return runs. The sample data is one sale whose
        ' figures agree with each other: the single line of 1 at price 8.000000 with VatRate 20
        ' has VatAmount 1.333330, which is 8 × 20 / 120, so the tax is taken out of a gross price.
        ' The ledger rows balance, with a debit of 8.00 against credits of 6.67 and 1.33. The
        ' header's TotalVatAmount is that 1.33 rounded to two places.
        Dim document As DocumentDto

        ' This is a multi-line VB string, so each JSON quote is doubled. The \"" sequences in the
        ' recipient name become an escaped quote in the JSON, which puts literal quote marks
        ' inside the company name.
        Dim Content As String = "
        {
            ""CompanyRecipient"": {
                ""Address"": [
                    {
                        ""Location"": ""ул. Примерна 1"",
                        ""Country"": ""България"",
                        ""ContactName"": null,
                        ""City"": ""Лом"",
                        ""PhoneNumber"": """",
                        ""PostalCode"": null
                    }
                ],
                ""BankAccounts"": [],
                ""Name"": ""\""Примерна Фирма\"" ООД"",
                ""NameEnglish"": null,
                ""ContactNameEnglish"": null,
                ""UploadedBy"": ""-1"",
                ""DownloadedBy"": [],
                ""ContactName"": null,
                ""Email"": """",
                ""Phone"": """",
                ""DueDays"": ""0"",
                ""Code"": null,
                ""PersonInCharge"": ""Мария Георгиева Иванова"",
                ""EIK"": ""1000000000001"",
                ""Bulstat"": null,
                ""VatNumber"": ""BG1000000000001"",
                ""Account"": null,
                ""CompanyAccounts"": null
            },
            ""CompanySender"": {
                ""Address"": [
                    {
                        ""Location"": ""ул. Тестова 5"",
                        ""Country"": ""България"",
                        ""ContactName"": ""Петър Петров Иванов"",
                        ""City"": ""Лом"",
                        ""PhoneNumber"": ""0888000000"",
                        ""PostalCode"": null
                    }
                ],
                ""BankAccounts"": [],
                ""Name"": ""Тестова Фирма ООД"",
                ""NameEnglish"": null,
                ""ContactNameEnglish"": null,
                ""UploadedBy"": ""-1"",
                ""DownloadedBy"": [],
                ""ContactName"": null,
                ""Email"": null,
                ""Phone"": ""0888000000"",
                ""DueDays"": ""0"",
                ""Code"": null,
                ""PersonInCharge"": ""Петър Петров Иванов"",
                ""EIK"": ""100000002"",
                ""Bulstat"": null,
                ""VatNumber"": null,
                ""Account"": null,
                ""CompanyAccounts"": null
            },
            ""DocumentDetails"": [
                {
                    ""ServiceGood"": {
                        ""Name"": ""Червен антифриз концентрат"",
                        ""Code"": """",
                        ""Price"": ""8.000000"",
                        ""FixPrice"": ""0.000000"",
                        ""EcoTax"": ""0.000000"",
                        ""Measure"": ""л."",
                        ""Barcode"": """",
                        ""Reference"": null,
                        ""VatRate"": ""20"",
                        ""UploadedBy"": ""-1"",
                        ""DownloadedBy"": [],
                        ""VatTermId"": null
                    },
                    ""Qtty"": ""1.000000"",
                    ""Amount"": ""8.000000"",
                    ""Reference"": """",
                    ""Measure"": ""л."",
                    ""VatAmount"": ""1.333330"",
                    ""TotalVatAmount"": ""1.333330""
                }
            ],
            ""Accountings"": [
                {
                    ""Id"": 0,
                    ""Number"": null,
                    ""AccountingDate"": null,
                    ""ViesMonth"": null,
                    ""DueDate"": null,
                    ""Term"": null,
                    ""Reference"": null,
                    ""OptionalReference"": null,
                    ""Vies"": null,
                    ""AccountingDetails"": [
                        {
                            ""VatTermId"": ""7"",
                            ""Direction"": ""Debit"",
                            ""Amount"": ""8.000000"",
                            ""AccountNumber"": ""411"",
                            ""VatTerm"": ""7"",
                            ""AccountingMaterialDetail"": null,
                            ""AccountingCurrencyDetail"": null
                        },
                        {
                            ""VatTermId"": ""7"",
                            ""Direction"": ""Credit"",
                            ""Amount"": ""6.670000"",
                            ""AccountNumber"": ""702"",
                            ""VatTerm"": ""7"",
                            ""AccountingMaterialDetail"": null,
                            ""AccountingCurrencyDetail"": null
                        },
                        {
                            ""VatTermId"": ""7"",
                            ""Direction"": ""Credit"",
                            ""Amount"": ""1.330000"",
                            ""AccountNumber"": ""453/2"",
                            ""VatTerm"": ""7"",
                            ""AccountingMaterialDetail"": null,
                            ""AccountingCurrencyDetail"": null
                        }
                    ],
                    ""Company"": null,
                    ""Document"": null
                }
            ],
            ""Date"": ""2021-07-15T12:36:49.8941945"",
            ""Term"": ""Продажби"",
            ""DueDate"": ""2021-07-15T12:36:49.8941945"",
            ""DocumentType"": ""1"",
            ""AccountingDate"": null,
            ""SourceDocumentNumber"": null,
            ""SourceDocumentDate"": null,
            ""SourceProtocolNumber"": null,
            ""SourceProtocolDate"": null,
            ""DealDestination"": ""гр. Лом"",
            ""Description"": null,
            ""DealTerms"": """",
            ""PaymentType"": ""1"",
            ""DocumentFormat"": ""1"",
            ""ReasonForNonCharging"": null,
            ""TotalAmount"": ""8.000000"",
            ""TotalVatAmount"": ""1.330000"",
            ""IsPaid"": ""False"",
            ""PaidAmount"": ""0.000000"",
            ""PaymentDate"": null,
            ""UniqueSaleNumber"": null,
            ""ReceiptNumber"": null,
            ""FiscalMemoryNumber"": null,
            ""MainDocumentId"": ""3999"",
            ""ReversalReason"": null,
            ""ReversalAcompaningDocumentDate"": null,
            ""ReversalAcompaningDocumentNumber"": null,
            ""ReversalAcompaningDocumentUSN"": null,
            ""ReversalAcompaningDocumentFiscalMemoryNumber"": null,
            ""UploadedBy"": ""-1"",
            ""DownloadedBy"": [],
            ""Name"": null,
            ""ContactName"": null,
            ""PersonInCharge"": null,
            ""EIK"": null,
            ""VatNumber"": null,
            ""Identifier"": ""645""
        }"
        ' Any parse or conversion error is swallowed and an empty DocumentDto is returned. A typo
        ' in the JSON therefore shows up as a blank document, not as an exception.
        Try
            ' Newtonsoft matches JSON property names to DocumentDto members. By default it skips
            ' JSON members that have no match, and any member with no JSON value keeps its
            ' default. Values written as quoted text, such as "8.000000" or "False", are converted
            ' when the matching member has a numeric or Boolean type. JSON null values leave
            ' members empty. Empty arrays such as BankAccounts and DownloadedBy come back as empty
            ' collections, not Nothing. A renamed DocumentDto member is simply left unset rather
            ' than causing an error.
            document = Newtonsoft.Json.JsonConvert.DeserializeObject(Of DocumentDto)(Content)

        Catch ex As Exception
            ' The fallback is whatever the DocumentDto constructor produces, with none of the
            ' sample values filled in. The caught exception is not rethrown or kept, so a caller
            ' can only tell this fallback from the real sample by its contents. For example, the
            ' sample has Identifier "645", MainDocumentId "3999" and exactly one DocumentDetails
            ' entry.
            document = New DocumentDto
        End Try
        ' Never returns Nothing for this fixed text: callers get either the parsed invoice or an
        ' empty DocumentDto.
        Return document
    End Function
End Class
