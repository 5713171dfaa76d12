Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace Nomenclatures

    ''' <summary>The registrations of the own company (table registration): name, address, tax numbers.</summary>
    Public Class ObjectsRegistrations
        Inherits Nomenclature

        Private m_registration As TObjectRegistration

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal config As Configuration)
            MyBase.New(dbApp, dbRepl, config, "registration", Nothing)
        End Sub

        Protected Overrides ReadOnly Property KeyColumns() As String()
            Get
                Return New String() {"Code", "Company", "Bulstat", "TaxNo"}
            End Get
        End Property

        Protected Overrides ReadOnly Property NameColumn() As String
            Get
                Return "Company"
            End Get
        End Property

        Protected Overrides Property Current() As Object
            Get
                Return m_registration
            End Get
            Set(ByVal value As Object)
                m_registration = DirectCast(value, TObjectRegistration)
            End Set
        End Property

        Protected Overrides Function SelectStatement() As String
            Return "SELECT * FROM registration"
        End Function

        ''' <summary>
        ''' The registration that documents print as the own company: the one marked IsDefault,
        ''' else the first. With none loaded the result is empty.
        ''' </summary>
        ''' <param name="userID">The user the document is made by (every user shares the default).</param>
        ''' <param name="reload">Reads the registrations again first.</param>
        Public Function DefaultObject(ByVal userID As Integer, ByVal reload As Boolean) As TObjectRegistration
            If reload OrElse NomenclatureDataSet Is Nothing Then Load()
            Dim rows() As DataRow = Table.Select(If(Table.Columns.Contains("IsDefault"), "CONVERT(IsDefault, 'System.Int32') <> 0", String.Empty), "ID")
            If rows.Length = 0 Then rows = Table.Select(String.Empty, "ID")
            SetCurrent(If(rows.Length > 0, rows(0), Nothing))
            Return m_registration
        End Function

    End Class

End Namespace
