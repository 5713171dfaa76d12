Imports System.Globalization
Imports System.IO
Imports System.Xml

Namespace Common

    ''' <summary>
    ''' Name-value state of a form's elements, kept in an XML file: WriteState/ReadState hold one value
    ''' per element and property, Load and Save read and write the file. The file sits in the same
    ''' tree as the Serialization files: SerializationFolder\DatabaseName\FolderIndex.
    ''' </summary>
    Public Class ElementStatePersistency

        Private Shared s_folderIndex As String

        ''' <summary>
        ''' The folder of the state files within the database folder. Nothing (the start value) means
        ''' the active user's folder, Serialization.SerializationIndex. The touch screen sets "1" for
        ''' the files that all users share and puts the old value back.
        ''' </summary>
        Public Shared Property FolderIndex As String
            Get
                Return s_folderIndex
            End Get
            Set(ByVal value As String)
                s_folderIndex = value
            End Set
        End Property

        Private ReadOnly m_state As New Dictionary(Of String, Dictionary(Of String, Object))(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Stores a value of an element. It is written to the file by Save.</summary>
        Public Sub WriteState(ByVal element As String, ByVal [property] As String, ByVal value As Object)
            Dim properties As Dictionary(Of String, Object) = Nothing
            If Not m_state.TryGetValue(element, properties) Then
                properties = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                m_state.Add(element, properties)
            End If
            properties([property]) = value
        End Sub

        ''' <summary>The stored value of an element, or defaultValue when none is stored.</summary>
        Public Function ReadState(ByVal element As String, ByVal [property] As String, ByVal defaultValue As Object) As Object
            Dim properties As Dictionary(Of String, Object) = Nothing
            Dim value As Object = Nothing
            If m_state.TryGetValue(element, properties) AndAlso properties.TryGetValue([property], value) Then
                Return value
            End If
            Return defaultValue
        End Function

        ''' <summary>Stores the size, place and window state of a form (or the bounds of a control).</summary>
        Public Sub WriteTypeProperties(ByVal element As String, ByVal control As Control)
            Dim bounds As Rectangle = control.Bounds
            If TypeOf control Is Form Then
                Dim form As Form = DirectCast(control, Form)
                If form.WindowState <> FormWindowState.Normal Then bounds = form.RestoreBounds
                If form.WindowState <> FormWindowState.Minimized Then WriteState(element, "WindowState", CInt(form.WindowState))
            End If
            WriteState(element, "Left", bounds.Left)
            WriteState(element, "Top", bounds.Top)
            WriteState(element, "Width", bounds.Width)
            WriteState(element, "Height", bounds.Height)
        End Sub

        ''' <summary>Puts back what WriteTypeProperties stored; a value not stored is left as it is.</summary>
        Public Sub ReadTypeProperties(ByVal element As String, ByVal control As Control)
            Dim bounds As Rectangle = control.Bounds
            Dim stored As New Rectangle(CInt(ReadState(element, "Left", bounds.Left)), CInt(ReadState(element, "Top", bounds.Top)),
                                        CInt(ReadState(element, "Width", bounds.Width)), CInt(ReadState(element, "Height", bounds.Height)))
            If TypeOf control Is Form Then
                Dim form As Form = DirectCast(control, Form)
                If stored <> bounds Then form.StartPosition = FormStartPosition.Manual
                form.Bounds = stored
                form.WindowState = CType(CInt(ReadState(element, "WindowState", CInt(form.WindowState))), FormWindowState)
            Else
                control.Bounds = stored
            End If
        End Sub

        ''' <summary>Reads the values stored in fileName; a missing file gives no values.</summary>
        Public Sub Load(ByVal fileName As String)
            m_state.Clear()
            Dim filePath As String = GetFilePath(fileName)
            If Not File.Exists(filePath) Then Exit Sub

            Dim document As New XmlDocument
            document.Load(filePath)
            For Each elementNode As XmlElement In document.DocumentElement.SelectNodes("Element")
                For Each propertyNode As XmlElement In elementNode.SelectNodes("Property")
                    Dim valueType As Type = Type.GetType(propertyNode.GetAttribute("Type"), False)
                    Dim value As Object = propertyNode.InnerText
                    If valueType IsNot Nothing AndAlso valueType IsNot GetType(String) Then
                        value = Convert.ChangeType(value, valueType, CultureInfo.InvariantCulture)
                    End If
                    WriteState(elementNode.GetAttribute("Name"), propertyNode.GetAttribute("Name"), value)
                Next
            Next
        End Sub

        ''' <summary>Writes every stored value to fileName.</summary>
        Public Sub Save(ByVal fileName As String)
            Dim filePath As String = GetFilePath(fileName)
            Directory.CreateDirectory(Path.GetDirectoryName(filePath))

            Dim document As New XmlDocument
            Dim root As XmlElement = document.CreateElement("State")
            document.AppendChild(root)
            For Each element As KeyValuePair(Of String, Dictionary(Of String, Object)) In m_state
                Dim elementNode As XmlElement = document.CreateElement("Element")
                elementNode.SetAttribute("Name", element.Key)
                For Each [property] As KeyValuePair(Of String, Object) In element.Value
                    Dim value As Object = [property].Value
                    If value Is Nothing Then Continue For
                    ' An enum is kept as its number, which the callers convert back with CInt or CByte.
                    If value.GetType().IsEnum Then value = Convert.ChangeType(value, [Enum].GetUnderlyingType(value.GetType()))
                    Dim propertyNode As XmlElement = document.CreateElement("Property")
                    propertyNode.SetAttribute("Name", [property].Key)
                    propertyNode.SetAttribute("Type", value.GetType().FullName)
                    propertyNode.InnerText = Convert.ToString(value, CultureInfo.InvariantCulture)
                    elementNode.AppendChild(propertyNode)
                Next
                root.AppendChild(elementNode)
            Next
            document.Save(filePath)
        End Sub

        Private Shared Function GetFilePath(ByVal fileName As String) As String
            Dim folder As String = If(s_folderIndex, CStr(Serialization.SerializationIndex))
            Return Path.Combine(Path.Combine(Path.Combine(Serialization.SerializationFolder, Serialization.DatabaseName), folder), fileName)
        End Function

    End Class

End Namespace
