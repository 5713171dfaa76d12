Imports Telbebex.Operations.ServiceRSGE.Infrastructure.CustomAttributes
Imports System.Windows.Forms

Namespace Operations.ServiceRSGE.DTOs

	''' <summary>
	''' One row of the waybill grid. Status and WaybillType are strings, so they hold display text
	''' rather than enum values.
	''' </summary>
	Public Class WaybillDTO
#Region "Fields"
		''' <summary>
		''' Date fields hold Date.MinValue until they are set.
		''' </summary>
		Private _DateOfCreation As Date
		''' <summary>
		''' String fields start as Nothing until set, so a row built without them carries null text
		''' rather than an empty string.
		''' </summary>
		Private _WaybillNumber As String
		Private _Status As String
		Private _WaybillType As String
		Private _Partner As String
		Private _PlaceOfCommencement As String
		Private _PlaceOfGraduation As String
		Private _CarNumber As String
		''' <summary>
		''' Amount is a Double that starts at 0. It is binary floating point, so a decimal figure
		''' such as 0.1 is stored as its nearest double.
		''' </summary>
		Private _Amount As Double
		Private _DateOfActivation As Date
#End Region

#Region "Properties"
		''' <summary>
		''' The display-name key is a plain string, so it must match its resource entry exactly.
		''' DateOfCreation has no ColumnSize attribute, unlike the three Fill columns.
		''' </summary>
		<LocalizedDisplayName("strDateOfCreation")> _
		Public Property DateOfCreation As Date
			Get
				Return _DateOfCreation
			End Get
			Set(ByVal value As Date)
				_DateOfCreation = value
			End Set
		End Property

		''' <summary>
		''' This key names a label's Text entry rather than a str-prefixed one, so renaming that
		''' entry means changing this string too.
		''' </summary>
		<LocalizedDisplayName("lblWaybillNumber.Text")> _
		Public Property WaybillNumber As String
			Get
				Return _WaybillNumber
			End Get
			Set(ByVal value As String)
				' The setter stores the value as given, with no trimming, null check or format
				' check on the number.
				_WaybillNumber = value
			End Set
		End Property

		<LocalizedDisplayName("strStatus")> _
		Public Property Status As String
			Get
				Return _Status
			End Get
			Set(ByVal value As String)
				' Any text is accepted here; nothing limits Status to a fixed set of values.
				_Status = value
			End Set
		End Property

		<LocalizedDisplayName("lblWaybillType.Text")> _
		Public Property WaybillType As String
			Get
				Return _WaybillType
			End Get
			Set(ByVal value As String)
				_WaybillType = value
			End Set
		End Property

		''' <summary>
		''' Partner and both place columns use Fill, so they share the spare grid width.
		''' </summary>
		<LocalizedDisplayName("lblPartnerCaption.Text"), ColumnSize(DataGridViewAutoSizeColumnMode.Fill)> _
		Public Property Partner As String
			Get
				Return _Partner
			End Get
			Set(ByVal value As String)
				_Partner = value
			End Set
		End Property

		''' <summary>
		''' PlaceOfCommencement and PlaceOfGraduation are paired with the transport start and end
		''' keys.
		''' </summary>
		<LocalizedDisplayName("lblTransportStart.Text"), ColumnSize(DataGridViewAutoSizeColumnMode.Fill)> _
		Public Property PlaceOfCommencement As String
			Get
				Return _PlaceOfCommencement
			End Get
			Set(ByVal value As String)
				_PlaceOfCommencement = value
			End Set
		End Property

		<LocalizedDisplayName("lblTransportEnd.Text"), ColumnSize(DataGridViewAutoSizeColumnMode.Fill)> _
		Public Property PlaceOfGraduation As String
			Get
				Return _PlaceOfGraduation
			End Get
			Set(ByVal value As String)
				_PlaceOfGraduation = value
			End Set
		End Property

		<LocalizedDisplayName("lblVehicle.Text")> _
		Public Property CarNumber As String
			Get
				Return _CarNumber
			End Get
			Set(ByVal value As String)
				_CarNumber = value
			End Set
		End Property

		<LocalizedDisplayName("strAmount")> _
		Public Property Amount As Double
			Get
				Return _Amount
			End Get
			Set(ByVal value As Double)
				' Any Double is stored, including negative values, zero and NaN.
				_Amount = value
			End Set
		End Property

		<LocalizedDisplayName("strDateOfActivation")> _
		Public Property DateOfActivation As Date
			Get
				Return _DateOfActivation
			End Get
			Set(ByVal value As Date)
				' DateOfActivation is written independently of DateOfCreation; nothing orders the
				' two dates.
				_DateOfActivation = value
			End Set
		End Property
#End Region

	End Class

End Namespace
