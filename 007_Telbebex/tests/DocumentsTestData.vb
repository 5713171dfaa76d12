Imports System.Windows.Forms
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Setup
Imports Xunit

''' <summary>
''' The documents of the documents manager and tax document tests: a partner, location, user, VAT
''' group, currency, lot, payment type (cash) and two goods with the ID key; sales of the partner.
''' The windows are driven through their controls, as the user drives them.
''' </summary>
Friend Module DocumentsTestData

    Public Sub AddNomenclatures(ByVal db As Database, ByVal key As Integer)
        db.ExecuteNonQuery("INSERT INTO users (ID, Code, Name, Name2) VALUES (?, ?, ?, ?)", key, "U" & key, "Operator " & key, "Operator " & key)
        db.ExecuteNonQuery("INSERT INTO objects (ID, Code, Name, Name2) VALUES (?, ?, ?, ?)", key, "O" & key, "Shop " & key, "Shop " & key)
        db.ExecuteNonQuery("INSERT INTO partners (ID, Code, Company, Company2) VALUES (?, ?, ?, ?)", key, "P" & key, "Buyer " & key, "Buyer " & key)
        db.ExecuteNonQuery("INSERT INTO vatgroups (ID, Code, Name, VATValue) VALUES (?, ?, ?, ?)", key, "B", "VAT " & key, 20)
        db.ExecuteNonQuery("INSERT INTO currencies (ID, Currency) VALUES (?, ?)", key, "BGN")
        db.ExecuteNonQuery("INSERT INTO lots (ID, SerialNo) VALUES (?, ?)", key, " ")
        db.ExecuteNonQuery("INSERT INTO paymenttypes (ID, Name, PaymentMethod) VALUES (?, ?, ?)", key, "Cash " & key, CInt(TPaymentType.Cash) + 1)
        db.ExecuteNonQuery("INSERT INTO goods (ID, Code, Name, Name2, Measure1, TaxGroup) VALUES (?, ?, ?, ?, ?, ?)", key, "G1-" & key, "Apples", "Apples", "kg", key)
        db.ExecuteNonQuery("INSERT INTO goods (ID, Code, Name, Name2, Measure1, TaxGroup) VALUES (?, ?, ?, ?, ?, ?)", key + 1, "G2-" & key, "Pears", "Pears", "kg", key)
    End Sub

    ''' <summary>
    ''' A saved document of the partner (a sale unless said otherwise), number acct, of the day:
    ''' 2 x (10 + 2 VAT) apples and 1 x (5 + 1 VAT) pears, 30.00 with 5.00 VAT.
    ''' </summary>
    Public Sub AddDocument(ByVal db As Database, ByVal key As Integer, ByVal acct As Integer, ByVal day As Date,
                           Optional ByVal operType As TOperType = TOperType.Sale)
        Dim line As String = "INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, VATIn, VATOut, CurrencyID, LotID, [Date], UserID) " &
                             "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
        Dim sign As Integer = If(operType = TOperType.Delivery, 1, -1)
        db.ExecuteNonQuery(line, CInt(operType), acct, key, key, key, key, 2, sign, 10, 10, 2, 2, key, key, day, key)
        db.ExecuteNonQuery(line, CInt(operType), acct, key + 1, key, key, key, 1, sign, 5, 5, 1, 1, key, key, day, key)
    End Sub

    ''' <summary>Removes what AddNomenclatures, AddDocument and the tax documents of the documents wrote.</summary>
    Public Sub Remove(ByVal db As Database, ByVal key As Integer, ByVal ParamArray accts() As Integer)
        For Each acct As Integer In accts
            For Each row As DataRow In db.ExecuteDataset("SELECT InvoiceNumber FROM documents WHERE Acct = ?", acct).Tables(0).Rows
                db.ExecuteNonQuery("DELETE FROM nextacct WHERE NextAcct = ?", "INV" & CStr(row("InvoiceNumber")))
            Next
            db.ExecuteNonQuery("DELETE FROM documents WHERE Acct = ?", acct)
            db.ExecuteNonQuery("DELETE FROM operations WHERE Acct = ? AND PartnerID = ?", acct, key)
        Next
        db.ExecuteNonQuery("DELETE FROM goods WHERE ID IN (?, ?)", key, key + 1)
        For Each table As String In New String() {"users", "objects", "partners", "vatgroups", "currencies", "lots", "paymenttypes"}
            db.ExecuteNonQuery("DELETE FROM " & table & " WHERE ID = ?", key)
        Next
    End Sub

    ''' <summary>
    ''' The settings of the warehouse (Bulgaria, prices without VAT) for the user key; whether
    ''' documents are printed without asking (Ever) or not at all (Never).
    ''' </summary>
    Public Function NewConfig(ByVal db As Database, ByVal key As Integer, ByVal print As Configuration.TStandartPrint) As Configuration
        Dim config As New Configuration() With {.ActiveUserID = key, .Country = TCountry.Bulgaria, .VATPrice = False, .StandardPrint = print}
        Security.UserSecurity.Security.Database = db
        Security.UserSecurity.Security.ActiveUserID = key
        Common.Delegates.SetMDIStatus = Sub(text As String)
                                        End Sub
        Return config
    End Function

    Public Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Runs the message loop of the window until the condition holds (at most half a minute).</summary>
    Public Sub WaitUntil(ByVal condition As Func(Of Boolean))
        Dim deadline As Date = Date.Now.AddSeconds(30)
        While Not condition()
            Assert.True(Date.Now < deadline, "The window did not finish in time.")
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Does what the user does in the next window of the type that opens (a dialog waits for it),
    ''' and closes every message box shown meanwhile, keeping its text.
    ''' </summary>
    Public Function WhenShown(Of T As Form)(ByVal action As Action(Of T), ByVal messages As List(Of String)) As Timer
        Dim timer As New Timer() With {.Interval = 50}
        Dim done As Boolean = False
        AddHandler timer.Tick,
            Sub(sender As Object, e As EventArgs)
                For Each box As MessageForm In Application.OpenForms.OfType(Of MessageForm)().ToList()
                    If box.Visible Then
                        messages.Add(String.Join(" ", box.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                        box.Close()
                    End If
                Next
                If done Then Return
                Dim shown As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                If shown IsNot Nothing Then
                    done = True
                    action(shown)
                End If
            End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>Answers every question the program asks with the button of that text (else closes it), keeping its text.</summary>
    Public Function Answer(ByVal button As String, ByVal messages As List(Of String)) As Timer
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick,
            Sub(sender As Object, e As EventArgs)
                For Each box As MessageForm In Application.OpenForms.OfType(Of MessageForm)().Where(Function(f) f.Visible).ToList()
                    messages.Add(String.Join(" ", box.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                    Dim choice As Button = box.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = button)
                    If choice IsNot Nothing Then choice.PerformClick() Else box.Close()
                Next
            End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>Closes every message box shown (an error report too), keeping its text.</summary>
    Public Function CloseMessages(ByVal messages As List(Of String)) As Timer
        Return WhenShown(Of MessageForm)(Sub(box)
                                         End Sub, messages)
    End Function

    ''' <summary>Fills in the number of the tax document and confirms it (btnOK), as the user does.</summary>
    Public Sub IssueTaxDocument(ByVal form As Form, ByVal number As String)
        Find(Of TextBox)(form, "tbNumber").Text = number
        Find(Of Button)(form, "btnOK").PerformClick()
    End Sub

End Module
