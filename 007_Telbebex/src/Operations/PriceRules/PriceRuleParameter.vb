' Holds the inputs gathered for evaluating price rules: the partner, object and user with their
' group codes, the calculation date, the operation type, the document rows, several money totals,
' three Boolean flags and a list of partner birthdays. The constructor creates the row list once
' and then calls Clear, which puts every field except the operation type back to its empty value.
' Sums are reset to Double.MinValue rather than zero, so a value that was never filled in differs
' from a real zero. SumGoodQtty reads the shared row list to total the quantity of one good across
' the document.
Namespace Operations.PriceRules

    ''' <summary>
    ''' Структура параметров цен
    ''' </summary>
    Public Class PriceRuleParameter

#Region "Fields"

        Private m_partnerID As Integer
        Private m_partnerGroupCode As String
        Private m_objectID As Integer
        Private m_objectGroupCode As String
        Private m_userID As Integer
        Private m_userGroupCode As String
        Private m_date As DateTime
        ''' <summary>
        ''' The one row list for the object's lifetime unless Goods is assigned. It is created in
        ''' the constructor, and Clear empties it rather than replacing it.
        ''' </summary>
        Private m_arrRows As ArrayList
        ''' <summary>
        ''' This and the other Double fields below are set to Double.MinValue by Clear, so a reader
        ''' must compare against that value before treating one as a real amount.
        ''' </summary>
        Private m_documentSum As Double
        Private m_turnoverSum As Double
        Private m_paymentSum As Double
        Private m_unpaidDocumentsSum As Double
        Private m_operType As Common.CommonModule.TOperType
        Private m_monthTurnoverSum As Double
        Private m_lastMonthTurnoverSum As Double
        Private m_duplicatedRows As Boolean
        Private m_insufficientQtty As Boolean
        Private m_lossPrice As Boolean
        Private m_advancePaymentBalance As Double
        Private m_advancePaymentBalanceInObject As Double
        Private m_paymentTransaction As Double
        ''' <summary>
        ''' Clear sets this to Nothing, not to an empty array, so readers must check for Nothing
        ''' before iterating.
        ''' </summary>
        Private m_partnersBirthDay As DateTime()

#End Region

#Region "Properties"

        ''' <summary>
        ''' Идентификатор клиента
        ''' </summary>
        Public Property PartnerID() As Integer
            Get
                Return m_partnerID
            End Get
            Set(ByVal Value As Integer)
                m_partnerID = Value
            End Set
        End Property

        ''' <summary>
        ''' Код группы клиента
        ''' </summary>
        Public Property PartnerGroupCode() As String
            Get
                Return m_partnerGroupCode
            End Get
            Set(ByVal Value As String)
                m_partnerGroupCode = Value
            End Set
        End Property

        ''' <summary>
        ''' Идентификатор объекта
        ''' </summary>
        Public Property ObjectID() As Integer
            Get
                Return m_objectID
            End Get
            Set(ByVal Value As Integer)
                m_objectID = Value
            End Set
        End Property

        ''' <summary>
        ''' Код группы объектов
        ''' </summary>
        Public Property ObjectGroupCode() As String
            Get
                Return m_objectGroupCode
            End Get
            Set(ByVal Value As String)
                m_objectGroupCode = Value
            End Set
        End Property

        ''' <summary>
        ''' Идентификатор пользователя
        ''' </summary>
        Public Property UserID() As Integer
            Get
                Return m_userID
            End Get
            Set(ByVal Value As Integer)
                m_userID = Value
            End Set
        End Property

        ''' <summary>
        ''' Код группы пользователя
        ''' </summary>
        Public Property UserGroupCode() As String
            Get
                Return m_userGroupCode
            End Get
            Set(ByVal Value As String)
                m_userGroupCode = Value
            End Set
        End Property

        ''' <summary>
        ''' Дата расчета цены
        ''' </summary>
        Public Property DateTime() As DateTime
            Get
                Return m_date
            End Get
            Set(ByVal Value As DateTime)
                m_date = Value
            End Set
        End Property

        ''' <summary>
        ''' Сумма документа
        ''' </summary>
        Public Property DocumentSum() As Double
            Get
                Return m_documentSum
            End Get
            Set(ByVal Value As Double)
                m_documentSum = Value
            End Set
        End Property

        ''' <summary>
        ''' Оборот по клиенту
        ''' </summary>
        Public Property TurnoverSum() As Double
            Get
                Return m_turnoverSum
            End Get
            Set(ByVal Value As Double)
                m_turnoverSum = Value
            End Set
        End Property

        ''' <summary>
        ''' Оплата от партнера и денежные транзакции
        ''' </summary>
        Public Property PaymentSum() As Double
            Get
                Return m_paymentSum
            End Get
            Set(ByVal Value As Double)
                m_paymentSum = Value
            End Set
        End Property

        ''' <summary>
        ''' Массив строк документа
        ''' </summary>
        Public Property Goods() As ArrayList
            Get
                ' Returns the live list itself, so rows a caller adds or removes through it change
                ' what SumGoodQtty counts and what Clear empties.
                Return m_arrRows
            End Get
            Set(ByVal Value As ArrayList)
                ' Replaces the list that Clear and SumGoodQtty work on. Assigning Nothing makes
                ' both of them throw a NullReferenceException, because each dereferences the list
                ' without a check.
                m_arrRows = Value
            End Set
        End Property

        ''' <summary>
        ''' Сумма задолженности по счетам
        ''' </summary>
        Public Property UnpaidDocumentsSum() As Double
            Get
                Return m_unpaidDocumentsSum
            End Get
            Set(ByVal Value As Double)
                m_unpaidDocumentsSum = Value
            End Set
        End Property

        ''' <summary>
        ''' Текущий тип операции
        ''' </summary>
        Public Property OperType() As Common.CommonModule.TOperType
            Get
                Return m_operType
            End Get
            Set(ByVal Value As Common.CommonModule.TOperType)
                m_operType = Value
            End Set
        End Property

        ''' <summary>
        ''' Сумма оборотов за текущий месяц
        ''' </summary>
        Public Property MonthTurnoverSum() As Double
            Get
                Return m_monthTurnoverSum
            End Get
            Set(ByVal Value As Double)
                m_monthTurnoverSum = Value
            End Set
        End Property

        ''' <summary>
        ''' Сумма оборотов за последние рассматриваемые месяцы
        ''' </summary>
        Public Property LastMonthTurnoverSum() As Double
            Get
                Return m_lastMonthTurnoverSum
            End Get
            Set(ByVal Value As Double)
                m_lastMonthTurnoverSum = Value
            End Set
        End Property

        ''' <summary>
        ''' Наличие дублирующихся строк
        ''' </summary>
        Public Property DuplicatedRows() As Boolean
            Get
                Return m_duplicatedRows
            End Get
            Set(ByVal Value As Boolean)
                m_duplicatedRows = Value
            End Set
        End Property

        ''' <summary>
        ''' Недостаточное количество в документе
        ''' </summary>
        Public Property InsufficientQtty() As Boolean
            Get
                Return m_insufficientQtty
            End Get
            Set(ByVal Value As Boolean)
                m_insufficientQtty = Value
            End Set
        End Property

        ''' <summary>
        ''' Убыточные цены
        ''' </summary>
        Public Property LossPrice() As Boolean
            Get
                Return m_lossPrice
            End Get
            Set(ByVal Value As Boolean)
                m_lossPrice = Value
            End Set
        End Property

        ''' <summary>
        ''' Баланс авансового платежа
        ''' </summary>
        Public Property AdvancePaymentBalance() As Double
            Get
                Return m_advancePaymentBalance
            End Get
            Set(ByVal Value As Double)
                m_advancePaymentBalance = Value
            End Set
        End Property

        ''' <summary>
        ''' Баланс авансового платежа по объекту
        ''' </summary>
        Public Property AdvancePaymentBalanceInObject() As Double
            Get
                Return m_advancePaymentBalanceInObject
            End Get
            Set(ByVal Value As Double)
                m_advancePaymentBalanceInObject = Value
            End Set
        End Property

        ''' <summary>
        ''' Сумма последней денежной транзакции
        ''' </summary>
        Public Property PaymentTransaction() As Double
            Get
                Return m_paymentTransaction
            End Get
            Set(ByVal Value As Double)
                m_paymentTransaction = Value
            End Set
        End Property

        ''' <summary>
        ''' Список дней рождения выбранных клиентов
        ''' </summary>
        Public Property PartnersBirthDay() As DateTime()
            Get
                ' Yields Nothing after Clear until a caller assigns an array.
                Return m_partnersBirthDay
            End Get
            Set(ByVal Value As DateTime())
                m_partnersBirthDay = Value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Конструктор класса
        ''' </summary>
        Public Sub New()
            ' The list must exist before Clear runs, because Clear calls m_arrRows.Clear() and
            ' would throw on Nothing.
            m_arrRows = New ArrayList
            Clear()
        End Sub

        ''' <summary>
        ''' Очистка структуры
        ''' </summary>
        Public Sub Clear()
            ' Resets every field except m_operType, which keeps whatever value was last assigned
            ' through OperType.
            m_partnerID = 0
            m_partnerGroupCode = String.Empty
            m_objectID = 0
            m_objectGroupCode = String.Empty
            m_userID = 0
            m_userGroupCode = String.Empty
            ' Date.MinValue serves as the "no date set" value, since a DateTime cannot be Nothing.
            m_date = Date.MinValue
            ' Empties the existing list in place, so a list reference obtained earlier through
            ' Goods also becomes empty.
            m_arrRows.Clear()
            ' Double.MinValue is the most negative Double, so an unset sum is distinguishable from
            ' a legitimate 0 or a negative balance.
            m_documentSum = Double.MinValue
            m_turnoverSum = Double.MinValue
            m_paymentSum = Double.MinValue
            m_unpaidDocumentsSum = Double.MinValue
            m_monthTurnoverSum = Double.MinValue
            m_lastMonthTurnoverSum = Double.MinValue
            m_advancePaymentBalance = Double.MinValue
            m_advancePaymentBalanceInObject = Double.MinValue
            m_paymentTransaction = Double.MinValue
            ' Nothing here, unlike the empty strings used for group codes, means PartnersBirthDay
            ' has no array at all.
            m_partnersBirthDay = Nothing
            m_duplicatedRows = False
            m_insufficientQtty = False
            m_lossPrice = False
        End Sub

        ''' <summary>
        ''' Подсчет количества товара по идентификатору
        ''' </summary>
        Public Function SumGoodQtty(ByVal iID As Integer) As Double
            ' Assigning to the function name sets the return value, so an empty list or an ID with
            ' no matching rows returns 0.
            SumGoodQtty = 0
            ' Each element is converted to TRowData, so any element of another type raises an
            ' InvalidCastException.
            For Each row As TRowData In m_arrRows
                ' Every row whose GoodID matches is added, so repeated rows for one good
                ' accumulate. For example, rows (GoodID 5, Qtty 2), (GoodID 7, Qtty 1) and (GoodID
                ' 5, Qtty 3) give SumGoodQtty(5) = 2 + 3 = 5 and SumGoodQtty(9) = 0.
                If row.GoodID = iID Then
                    SumGoodQtty += row.Qtty
                End If
            Next
        End Function

    End Class

End Namespace
