' Maps an ERROR_CODES XML document for XmlSerializer: ErrorCodes collects its ERROR_CODE children
' into Errors, and each ErrorCode keeps ID, TEXT and TYPE as plain strings without parsing.
Namespace Operations.ServiceRSGE.Models
	<System.Xml.Serialization.XmlRoot(ElementName:="ERROR_CODE")> _
	Public Class ErrorCode
		<System.Xml.Serialization.XmlElement(ElementName:="ID")> _
		Public Property Id() As [String]
			Get
				Return _Id
			End Get
			Set(ByVal value As [String])
				_Id = value
			End Set
		End Property
		Private _Id As [String]
		<System.Xml.Serialization.XmlElement(ElementName:="TEXT")> _
		Public Property Text() As [String]
			Get
				Return _Text
			End Get
			Set(ByVal value As [String])
				_Text = value
			End Set
		End Property
		Private _Text As [String]
		<System.Xml.Serialization.XmlElement(ElementName:="TYPE")> _
		Public Property Type() As [String]
			Get
				Return _Type
			End Get
			Set(ByVal value As [String])
				_Type = value
			End Set
		End Property
		Private _Type As [String]
	End Class

	<System.Xml.Serialization.XmlRoot(ElementName:="ERROR_CODES")> _
	Public Class ErrorCodes
		''' <summary>
		''' XmlElement on a list makes each ERROR_CODE a direct child of ERROR_CODES with no wrapper
		''' element; the root name on ErrorCode applies only when it is serialized on its own.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="ERROR_CODE")> _
		Public Property Errors() As List(Of ErrorCode)
			Get
				Return _Errors
			End Get
			Set(ByVal value As List(Of ErrorCode))
				_Errors = value
			End Set
		End Property
		Private _Errors As List(Of ErrorCode)
	End Class
End Namespace
