' Holds one waybill good as a bindable row: the remote values (name, barcode, quantity, price,
' total, measurement, VAT type) sit beside a local name, a local measurement and a flag telling
' whether the good already exists locally. The flag drives the computed Image column. The
' attributes on each property give the caption resource key and the column sizing used when a list
' of these objects is bound to a grid.
Imports Telbebex.Operations.ServiceRSGE.Infrastructure.CustomAttributes
Imports System.Windows.Forms
Imports Telbebex.Operations.ServiceRSGE

Namespace Operations.ServiceRSGE.DTOs

	Friend Class GoodDTO

#Region "Fields"
		Private _Name As String
		Private _Barcode As String
		Private _Quantity As Double
		Private _Price As Double
		Private _TotalPrice As Double
		Private _Measurement As String
		Private _VatType As String
		Private _LocalName As String
		Private _LocalMeasurement As String
		''' <summary>
		''' Backing value for ExistingLocally, the only input that decides which image the Image
		''' property returns.
		''' </summary>
		Private _ExistingLocally As Boolean
#End Region

		''' <summary>
		''' ExistingLocally starts False, so a new row shows the not-existing image until something
		''' sets the flag.
		''' </summary>
		Public Sub New()
			' Set default values
			Me.ExistingLocally = False
		End Sub

#Region "Properties"
		''' <summary>
		''' Read-only and computed on every get; it keeps no state of its own, so it follows
		''' ExistingLocally as soon as the flag changes.
		''' </summary>
		<LocalizedDisplayName("strExistingLocally")> _
		Public ReadOnly Property Image() As Byte()
			Get
				' ImageConverter turns the resource bitmap into an encoded byte array, a form an
				' image column can bind to; a new array is produced on each read.
				Dim imgConverter = New System.Drawing.ImageConverter()

				If Me.ExistingLocally Then
					Return DirectCast(imgConverter.ConvertTo(My.Resources.ExistingGood, GetType(Byte())), Byte())
				Else
					Return DirectCast(imgConverter.ConvertTo(My.Resources.NotExistingGood, GetType(Byte())), Byte())
				End If
			End Get
		End Property

		<LocalizedDisplayName("strName"), ColumnSize(DataGridViewAutoSizeColumnMode.Fill)> _
		Public Property Name As String
			Get
				Return _Name
			End Get
			Set(ByVal value As String)
				_Name = value
			End Set
		End Property

		<LocalizedDisplayName("strBarcode")> _
		Public Property Barcode As String
			Get
				Return _Barcode
			End Get
			Set(ByVal value As String)
				_Barcode = value
			End Set
		End Property

		<LocalizedDisplayName("strQuantity")> _
		Public Property Quantity As Double
			Get
				Return _Quantity
			End Get
			Set(ByVal value As Double)
				_Quantity = value
			End Set
		End Property

		<LocalizedDisplayName("strPrice")> _
		Public Property Price As Double
			Get
				Return _Price
			End Get
			Set(ByVal value As Double)
				_Price = value
			End Set
		End Property

		''' <summary>
		''' TotalPrice is stored as given and is not derived from Quantity and Price, so the three
		''' values can disagree if they are set separately.
		''' </summary>
		<LocalizedDisplayName("strRPTFinalSum")> _
		Public Property TotalPrice As Double
			Get
				Return _TotalPrice
			End Get
			Set(ByVal value As Double)
				_TotalPrice = value
			End Set
		End Property

		<LocalizedDisplayName("strHeaderMeasure")> _
		Public Property Measurement As String
			Get
				Return _Measurement
			End Get
			Set(ByVal value As String)
				_Measurement = value
			End Set
		End Property

		<LocalizedDisplayName("lblVATGroup.Text")> _
		Public Property VatType As String
			Get
				Return _VatType
			End Get
			Set(ByVal value As String)
				_VatType = value
			End Set
		End Property

		''' <summary>
		''' Shares the Fill sizing with Name, so the two name columns divide the spare grid width
		''' between them.
		''' </summary>
		<LocalizedDisplayName("strLocalName"), ColumnSize(DataGridViewAutoSizeColumnMode.Fill)> _
		Public Property LocalName As String
			Get
				Return _LocalName
			End Get
			Set(ByVal value As String)
				_LocalName = value
			End Set
		End Property

		<LocalizedDisplayName("strLocalMeasure")> _
		Public Property LocalMeasurement As String
			Get
				Return _LocalMeasurement
			End Get
			Set(ByVal value As String)
				_LocalMeasurement = value
			End Set
		End Property

		''' <summary>
		''' Browsable(False) keeps this flag out of generated grid columns; it is seen only through
		''' the Image column.
		''' </summary>
		<System.ComponentModel.Browsable(False)> _
		Public Property ExistingLocally As Boolean
			Get
				Return _ExistingLocally
			End Get
			Set(ByVal value As Boolean)
				_ExistingLocally = value
			End Set
		End Property
#End Region

	End Class

End Namespace
