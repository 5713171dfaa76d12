Imports System.Web
Imports System.Web.SessionState
Imports Telbebex.Common.CommonModule.GoodPriceGroup
Imports Telbebex.Data

Namespace DomainModel
    ''' <summary>
    ''' Holds one store customer's profile and login. The instance can be copied into and out of the
    ''' ASP.NET session under the key "ECommerceCustomer", and every query for customer accounts
    ''' runs through the Database held in _db.
    ''' </summary>
    Public Class ECommerceCustomer
        Implements System.Web.SessionState.IRequiresSessionState

        Private _customerID As Integer
        Private _customerName As String
        Private _partnerID As Integer = 0
        ''' <summary>
        ''' Stays PriceOut2 until Load replaces it with the customer's PriceGroup column.
        ''' </summary>
        Private _priceGroup As Telbebex.Common.CommonModule.GoodPriceGroup = Telbebex.Common.CommonModule.GoodPriceGroup.PriceOut2
        Private _address, _postCode As String
        Private _email, _phone As String
        Private _vatNumber, _bulstat, _MOL As String
        Private _username, _password As String
        Private _userType As UserType
        ''' <summary>
        ''' Set only by the constructors, and read by every method that queries the database.
        ''' </summary>
        Private _db As Database

#Region "Properties"

        Public Property CustomerID() As Integer
            Get
                Return _customerID
            End Get
            Set(ByVal value As Integer)
                _customerID = value
            End Set
        End Property
        Public Property CustomerName() As String
            Get
                Return _customerName
            End Get
            Set(ByVal value As String)
                _customerName = value
            End Set
        End Property
        Public Property PartnerID() As Integer
            Get
                Return _partnerID
            End Get
            Set(ByVal value As Integer)
                _partnerID = value
            End Set
        End Property
        Public Property PriceGroup() As Telbebex.Common.CommonModule.GoodPriceGroup
            Get
                Return _priceGroup
            End Get
            Set(ByVal value As Telbebex.Common.CommonModule.GoodPriceGroup)
                _priceGroup = value
            End Set
        End Property
        Public Property Address() As String
            Get
                Return _address
            End Get
            Set(ByVal value As String)
                _address = value
            End Set
        End Property
        Public Property PostCode() As String
            Get
                Return _postCode
            End Get
            Set(value As String)
                _postCode = value
            End Set
        End Property
        Public Property Email() As String
            Get
                Return _email
            End Get
            Set(ByVal value As String)
                _email = value
            End Set
        End Property
        Public Property Phone() As String
            Get
                Return _phone
            End Get
            Set(ByVal value As String)
                _phone = value
            End Set
        End Property
        Public Property VatNumber() As String
            Get
                Return _vatNumber
            End Get
            Set(ByVal value As String)
                _vatNumber = value
            End Set
        End Property
        Public Property Bulstat() As String
            Get
                Return _bulstat
            End Get
            Set(ByVal value As String)
                _bulstat = value
            End Set
        End Property
        Public Property MOL() As String
            Get
                Return _MOL
            End Get
            Set(ByVal value As String)
                _MOL = value
            End Set
        End Property
        Public Property Username() As String
            Get
                Return _username
            End Get
            Set(ByVal value As String)
                _username = value
            End Set
        End Property
        Public Property Password() As String
            Get
                Return _password
            End Get
            Set(ByVal value As String)
                _password = value
            End Set
        End Property
        Public Property UserType() As UserType
            Get
                Return _userType
            End Get
            Set(ByVal value As UserType)
                _userType = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Leaves every profile property at its default: strings are Nothing, PartnerID is 0 and
        ''' PriceGroup is PriceOut2. LogOut stores an instance built this way as the empty session
        ''' customer.
        ''' </summary>
        Sub New(ByVal db As Database)
            _db = db
        End Sub

        ''' <summary>
        ''' Copies the session customer into this new object one property at a time, and does not
        ''' return the stored object itself. The bFromSession argument is not read. The db argument
        ''' is used in place of the database of the stored copy. When the session has no entry, the
        ''' result equals the one-argument constructor. A current HTTP context with session state is
        ''' required.
        ''' </summary>
        Sub New(ByVal bFromSession As Boolean, ByVal db As Database)

            If Not HttpContext.Current.Session("ECommerceCustomer") Is Nothing Then
                Dim cust As ECommerceCustomer = CType(HttpContext.Current.Session("ECommerceCustomer"), ECommerceCustomer)
                Me.CustomerID = cust.CustomerID
                Me.CustomerName = cust.CustomerName
                Me.PartnerID = cust.PartnerID
                Me.PriceGroup = cust.PriceGroup
                Me.Address = cust.Address
                Me.PostCode = cust.PostCode
                Me.Phone = cust.Phone
                Me.Email = cust.Email
                Me.VatNumber = cust.VatNumber
                Me.Bulstat = cust.Bulstat
                Me.MOL = cust.MOL
                Me.Username = cust.Username
                Me.Password = cust.Password
                Me.UserType = cust.UserType
            End If

            _db = db
        End Sub

        ''' <summary>
        ''' Stores this instance under the same key that the session constructor and LogOut use.
        ''' </summary>
        Public Sub SaveState()
            HttpContext.Current.Session("ECommerceCustomer") = Me
        End Sub

        ''' <summary>
        ''' Looks up the customer by the username and password pair. Properties are filled only when
        ''' exactly one row matches. With no rows or several rows, it returns False and the object
        ''' is left as it was.
        ''' </summary>
        Public Function Load(ByVal username As String, ByVal password As String) As Boolean

            Dim customerDetails As DataSet = _db.ExecuteDataset( _
                    "SELECT StoreCustomers.ID AS CustomerID, Partners.ID AS PartnerID, * FROM StoreCustomers" & _
                    " INNER JOIN Partners ON StoreCustomers.PartnerID = Partners.ID" & _
                    " WHERE Username = ? AND Password = ?", username, password)

            If customerDetails.Tables(0).Rows.Count = 1 Then
                ' Each column value goes through ToString and is then converted implicitly to the
                ' property's type. The CustomerID and PartnerID aliases separate the ID columns of
                ' the two joined tables, which SELECT * would otherwise return under the same
                ' name.
                Me.CustomerID = customerDetails.Tables(0).Rows(0)("CustomerID").ToString
                Me.CustomerName = customerDetails.Tables(0).Rows(0)("Names").ToString
                Me.PartnerID = customerDetails.Tables(0).Rows(0)("PartnerID").ToString
                ' The text value is parsed with CInt and then converted to the enum. For example,
                ' a stored "3" becomes GoodPriceGroup value 3.
                Me.PriceGroup = CInt(customerDetails.Tables(0).Rows(0)("PriceGroup").ToString)
                Me.Address = customerDetails.Tables(0).Rows(0)("Address").ToString
                Me.PostCode = customerDetails.Tables(0).Rows(0)("PostCode").ToString
                Me.Phone = customerDetails.Tables(0).Rows(0)("Phone").ToString
                Me.Email = customerDetails.Tables(0).Rows(0)("Email").ToString
                Me.VatNumber = customerDetails.Tables(0).Rows(0)("VatNumber").ToString
                Me.Bulstat = customerDetails.Tables(0).Rows(0)("Bulstat").ToString
                Me.MOL = customerDetails.Tables(0).Rows(0)("MOL").ToString
                Me.Username = customerDetails.Tables(0).Rows(0)("Username").ToString
                Me.Password = customerDetails.Tables(0).Rows(0)("Password").ToString
                Me.UserType = customerDetails.Tables(0).Rows(0)("UserType").ToString
                Load = True
            Else
                Load = False
            End If

        End Function

        ''' <summary>
        ''' Returns True when the username is free and False when it is taken. For example, a count
        ''' of 1 gives False.
        ''' </summary>
        Public Function CheckForDuplicateUsername(ByVal username As String) As Boolean
            Dim result As Integer
            result = _db.ExecuteScalar("SELECT Count(*) FROM StoreCustomers WHERE Username = ?", username)
            If result > 0 Then Return False Else Return True
        End Function

        ''' <summary>
        ''' Same inverted meaning as CheckForDuplicateUsername: True means no customer has this
        ''' email.
        ''' </summary>
        Public Function CheckForDuplicateEmail(ByVal email As String) As Boolean
            Dim result As Integer
            result = _db.ExecuteScalar("SELECT Count(*) FROM StoreCustomers WHERE Email = ?", email)
            If result > 0 Then Return False Else Return True
        End Function

        ''' <summary>
        ''' Uses emailConf.Recipients as the exact Email value to look up. If a customer is found,
        ''' the method fills in the subject and message on the caller's configuration object and
        ''' sends the mail. The returned status tells apart a missing email, a failed send and
        ''' success.
        ''' </summary>
        Public Function PasswordRetrieval(ByVal emailConf As Tools.EmailConfiguration) As PasswordRetrievalStatus
            Dim retrievedData As DataSet
            retrievedData = _db.ExecuteDataset("SELECT Username, Password FROM StoreCustomers WHERE Email = ?", _
                                               emailConf.Recipients)

            ' Treats a result with no table the same as a table with no rows.
            If Not (retrievedData.Tables.Count > 0 AndAlso retrievedData.Tables(0).Rows.Count > 0) Then
                Return PasswordRetrievalStatus.NonExistingEmail
            Else
                Dim mailer As Tools.Mailer = New Tools.Mailer
                ' The subject is the request's host name, then " - ", then the localized
                ' forgotten-password text.
                emailConf.SmtpSubject = System.Web.HttpContext.Current.Request.Url.Host & " - " & Resources.Dictionary.strForgottenPassword
                ' When several customers share the email, only the first row's username and
                ' password are put into the message, as format arguments 0 and 1.
                emailConf.Message = String.Format(Resources.Dictionary.strMessageForgottenPassword, retrievedData.Tables(0).Rows(0)("Username").ToString, retrievedData.Tables(0).Rows(0)("Password").ToString)
                If (Not mailer.SendCustomerEmail(emailConf)) Then
                    Return PasswordRetrievalStatus.EmailError
                Else
                    Return PasswordRetrievalStatus.Success
                End If
            End If
        End Function

        ''' <summary>
        ''' newCustomerData must hold 12 values in the same order as the column list, from Names
        ''' through Password, because the placeholders are positional.
        ''' </summary>
        Public Function CreateCustomer(ByVal newCustomerData() As Object) As Boolean
            Dim result As Byte = 0
            Dim sqlStatement As String = "INSERT INTO StoreCustomers" & _
                                      " (Names, Address, Postcode, Phone, Email, VatNumber, Bulstat, MOL, UserType, PartnerID, Username, Password)" & _
                                      " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

            result = _db.ExecuteNonQuery(sqlStatement, newCustomerData)

            ' The affected-row count in the Byte is converted to Boolean: 1 row gives True and 0
            ' gives False.
            Return result
        End Function

        ''' <summary>
        ''' customerData must hold 9 values in order, from Names through Password. The row to update
        ''' is chosen by this object's CustomerID, so that property must be set first, for example
        ''' by Load. Username, UserType and PartnerID are left unchanged.
        ''' </summary>
        Public Function UpdateCustomerProfile(ByVal customerData() As Object) As Boolean
            Dim result As Byte = 0
            Dim sqlStatement As String = "UPDATE StoreCustomers SET" & _
                                      " Names = ?," & _
                                      " Address = ?," & _
                                      " Postcode = ?," & _
                                      " Phone = ?," & _
                                      " Email = ?," & _
                                      " VatNumber = ?," & _
                                      " Bulstat = ?," & _
                                      " MOL = ?," & _
                                      " Password = ?" & _
                                      " WHERE ID = " & CustomerID

            result = _db.ExecuteNonQuery(sqlStatement, customerData)

            Return result
        End Function

        ''' <summary>
        ''' The customerID parameter hides the CustomerID property, so the query uses the argument,
        ''' not this object's own ID.
        ''' </summary>
        Public Function GetCustomerDataByID(ByVal customerID As Integer) As DataView
            Return _db.ExecuteDataset("SELECT * FROM StoreCustomers WHERE ID = ?", customerID).Tables(0).DefaultView
        End Function

        Public Function GetOrdersCount(ByVal customerID As Integer) As Integer
            Return _db.ExecuteScalar("SELECT COUNT(*) FROM StoreOrders WHERE CustomerID = ?", customerID)
        End Function

        ''' <summary>
        ''' Removes only the StoreCustomers row. The return value is the number of rows affected.
        ''' </summary>
        Public Function DeleteCustomer(ByVal customerID As Integer) As Integer
            Return _db.ExecuteNonQuery("DELETE FROM StoreCustomers WHERE ID = ?", customerID)
        End Function

        Public Function AddPartnerRelationship(ByVal partnerID As Integer, ByVal customerID As Integer) As Integer
            Return _db.ExecuteNonQuery("UPDATE StoreCustomers SET PartnerID = ? WHERE ID = ?", partnerID, customerID)
        End Function

        ''' <summary>
        ''' Lists every partner's ID and Company, sorted by company name.
        ''' </summary>
        Public Function GetAllPartners() As DataView
            Return _db.ExecuteDataset("SELECT ID, Company FROM Partners ORDER BY Company").Tables(0).DefaultView
        End Function

        Public Sub LogOut()
            If Not (HttpContext.Current.Session("ECommerceCustomer") Is Nothing) Then
                HttpContext.Current.Session("ECommerceCustomer") = Nothing
            End If
            ' Puts a fresh, empty customer in the session, so the key still has an entry after
            ' logout. It is not left Nothing.
            HttpContext.Current.Session("ECommerceCustomer") = New ECommerceCustomer(_db)
        End Sub

    End Class

End Namespace
