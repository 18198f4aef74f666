' Builds request payloads for a remote API, either as a JSON object holding "method" and "params"
' or as an XML "Details" document holding login credentials and a procedure element. It turns JSON
' replies into typed results, records API faults and XML "Error" messages, and escapes strings for
' XML or SQL text. Each method that takes a connection reports trouble by adding a thrownError to
' that connection's errors list before rethrowing. An InternalException means the problems were
' already recorded, so outer handlers pass it on without adding another entry.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class extra
#Region "Json Functions"
	''' <summary>
	''' Returns indented JSON such as {"method": "X", "params": {"CompanyID": 5, "Ids": ["1","2"]}}.
	''' Each extra is written according to its type text, and an extra whose type is not one of the
	''' five handled names is dropped without notice.
	''' </summary>
	Public Shared Function generateJson(ByRef talreVoConnection As connection, ByVal procedure As String, Optional ByVal extras As IList(Of ExtraList) = Nothing, Optional companyID As String = Nothing)
		Dim returnString As String

		Try
			' In Visual Basic, Nothing compares equal to "", so a missing procedure also throws
			' here.
			If (procedure = "") Then
				Throw New System.Exception("No Procedure was specified.  Unable to generate json string.")
			End If

			Dim returnJson As String = ""
			Dim sb = New System.Text.StringBuilder()
			Dim sw = New System.IO.StringWriter()
			Dim writer As JsonWriter = New JsonTextWriter(sw)
			writer.Formatting = Formatting.Indented
			writer.WriteStartObject()
			writer.WritePropertyName("method")
			writer.WriteValue(procedure)
			writer.WritePropertyName("params")
			writer.WriteStartObject()
			If (Not IsNothing(companyID)) Then
				writer.WritePropertyName("CompanyID")
				' A companyID that CInt cannot convert throws, which is logged and rethrown below.
				writer.WriteValue(CInt(companyID))
			End If
			If Not IsNothing(extras) Then
				For Each extra In extras
					Dim dataType As String = extra.type
					If (dataType = "Integer") Then
						writer.WritePropertyName(extra.key)
						writer.WriteValue(CInt(extra.value))
					ElseIf (dataType = "String") Then
						writer.WritePropertyName(extra.key)
						writer.WriteValue(CStr(extra.value))
					ElseIf (dataType = "Double") Then
						writer.WritePropertyName(extra.key)
						writer.WriteValue(CDbl(extra.value))
					ElseIf (dataType = "Boolean") Then
						writer.WritePropertyName(extra.key)
						writer.WriteValue(CBool(extra.value))
					ElseIf (dataType = "Array") Then
						writer.WritePropertyName(extra.key)
						' Array values arrive as one pipe-separated string, so "1|2|3" becomes
						' ["1","2","3"], all written as strings.
						Dim inputArray() As String = extra.value.ToString.Split("|")
						writer.WriteStartArray()
						For Each arrayValue As String In inputArray
							writer.WriteValue(arrayValue)
						Next
						writer.WriteEndArray()
					End If
				Next
			End If


			' This closes "params", and WriteEnd then closes the outer object.
			writer.WriteEndObject()
			writer.WriteEnd()
			returnString = sw.GetStringBuilder().ToString()
			sw.Close()
			writer.Flush()
			returnJson = returnString
			Return returnJson
		Catch ex As Exception
			Dim myError As New thrownError()
			myError.errorProcedure = "generateJson"
			myError.errorString = ex.Message
			myError.errorType = "internal"
			myError.stackTrace = ex.StackTrace
			talreVoConnection.errors.Add(myError)
			Throw
		End Try
	End Function
#End Region

#Region "XML Functions"
	''' <summary>
	''' Writes Login (User, Pass) followed by an element named after the procedure, so the procedure
	''' must be a legal XML name or the writer throws.
	''' </summary>
	Public Shared Function generateXML(ByRef talreVoConnection As connection, ByVal procedure As String, Optional ByVal extras As IList(Of ExtraList) = Nothing, Optional companyID As String = Nothing)
		Try
			If (procedure = "") Then
				Throw New System.Exception("No Procedure was specified.  Unable to generate json string.")
			End If
			If Not (talreVoConnection.edition = "E" Or talreVoConnection.edition = "L" Or talreVoConnection.edition = "S") Then
				Throw New System.Exception("talreVo Edition is not set.  Must be set to Enterpise, Streamline or Lite")
			End If
			Dim returnXml As String = ""
			Dim memStream = New IO.MemoryStream()
			Dim xml_writer = System.Xml.XmlWriter.Create(memStream)
			xml_writer.WriteStartElement("Details")
			xml_writer.WriteStartElement("Login")
			' The companyID argument only decides whether CompanyID is written, and the value
			' written always comes from the connection. Lite and Streamline put it inside Login,
			' while Enterprise puts it inside the procedure element.
			If Not IsNothing(companyID) And (talreVoConnection.edition = "S" Or talreVoConnection.edition = "L") Then
				xml_writer.WriteElementString("CompanyID", talreVoConnection.companyID)
			End If
			xml_writer.WriteElementString("User", talreVoConnection.username)
			xml_writer.WriteElementString("Pass", talreVoConnection.password)
			xml_writer.WriteEndElement() 'Close the login element
			xml_writer.WriteStartElement(procedure)
			If Not IsNothing(companyID) And talreVoConnection.edition = "E" Then
				xml_writer.WriteElementString("CompanyID", talreVoConnection.companyID)
			End If
			If Not IsNothing(extras) Then
				For Each extra In extras
					' Extras are written as plain child elements, and their type field is not used
					' here.
					xml_writer.WriteElementString(extra.key, extra.value)
				Next
			Else
				' With no extras, an empty Search element keeps the procedure element from being
				' empty.
				xml_writer.WriteElementString("Search", "")
			End If
			xml_writer.WriteEndElement() 'Close the element item that's based on the procedure.
			xml_writer.WriteEndElement() 'Close the master element
			' The writer must be closed before the stream is read, so its buffered output reaches
			' memStream.
			xml_writer.Close()
			returnXml = System.Text.Encoding.UTF8.GetString(memStream.ToArray())
			' XmlWriter writes a UTF-8 byte order mark, which is removed from the decoded
			' text.
			returnXml = returnXml.TrimStart(ChrW(&HFEFF))
			Return returnXml
		Catch ex As InternalException
			Throw
		Catch ex As Exception
			Dim myError As New thrownError()
			myError.errorProcedure = "parseJsonResponse"
			myError.errorString = ex.Message
			myError.errorType = "internal"
			myError.stackTrace = ex.StackTrace
			talreVoConnection.errors.Add(myError)
			Throw
		End Try
	End Function

#End Region

#Region "Response Processing"
	''' <summary>
	''' The <c>parseJsonResponse</c> function turns a JSON response into a list holding the typed results and their raw JSON strings.
	''' </summary>
	''' <example>
	''' Shared companies As List(Of companies)
	''' companies = extra.parseJsonResponse(Of companies)(connection, json).First()
	''' </example>
	Public Shared Function parseJsonResponse(Of T)(ByRef talreVoConnection As connection, ByVal response As String) As List(Of Object)
		Try
			Dim fullObject As New List(Of Object)
			Dim jsonResponse As New List(Of String)
			Dim resultItem As T
			Dim resultList As New List(Of T)
			Dim responseObject As JObject = JObject.Parse(response)
			Dim result As JEnumerable(Of Newtonsoft.Json.Linq.JToken) = responseObject("result").Children()
			Dim objectSerializer As New JsonSerializerSettings()
			Try
				' When "result" is an array of objects, its first child's first member is a
				' property with a value, so each element is deserialized separately. Otherwise the
				' whole "result" becomes one item.
				If (result.First().First.HasValues) Then
					For Each item As Newtonsoft.Json.Linq.JToken In result
						objectSerializer.NullValueHandling = NullValueHandling.Ignore
						resultItem = JsonConvert.DeserializeObject(Of T)(item.ToString(), objectSerializer)
						resultList.Add(resultItem)
						jsonResponse.Add(item.ToString())
					Next
				Else
					If ((responseObject("result").HasValues)) Then
						objectSerializer.NullValueHandling = NullValueHandling.Ignore
						resultItem = JsonConvert.DeserializeObject(Of T)(responseObject("result").ToString(), objectSerializer)
						resultList.Add(resultItem)
						jsonResponse.Add(responseObject("result").ToString())
					End If
				End If

			Catch ex As Exception
				' Any failure in the per-item path lands here. For example, an empty array makes
				' First() throw, and an empty result then adds nothing.
				If ((responseObject("result").HasValues)) Then
					objectSerializer.NullValueHandling = NullValueHandling.Ignore
					resultItem = JsonConvert.DeserializeObject(Of T)(responseObject("result").ToString(), objectSerializer)
					resultList.Add(resultItem)
					jsonResponse.Add(responseObject("result").ToString())
				End If
			End Try

			Dim errorObject As JObject = JObject.Parse(response)
			Dim errorList = New List(Of ErrorResult)
			Dim ds As New JsonSerializerSettings()
			objectSerializer.NullValueHandling = NullValueHandling.Ignore
			' A JSON null "error" deserializes to Nothing, which means success.
			Dim parsedError As ErrorResult = JsonConvert.DeserializeObject(Of ErrorResult)(responseObject("error").ToString(), ds)

			If Not (parsedError Is Nothing) Then
				errorList.Add(parsedError)
				If errorList.Count > 0 Then
					For Each r As ErrorResult In errorList
						If Not (r Is Nothing) Then
							' faultString defaults to "", so it is only Nothing when the reply
							' sends an explicit null. A logged entry reads like "Bad login (12)".
							If Not (r.faultString Is Nothing) Then
								Dim myError As New thrownError()
								myError.errorProcedure = "parseJsonResponse"
								myError.errorString = r.faultString & " (" & r.faultCode & ")"
								myError.errorType = "talreVo V11 API"
								talreVoConnection.errors.Add(myError)
							End If
						End If
					Next
					' Once an error object is present, this throws even if no entry was logged, so
					' callers must check the connection's errors list.
					Throw New InternalException()
				End If
			End If
			fullObject.Add(resultList)
			fullObject.Add(jsonResponse)
			Return fullObject
		Catch ex As InternalException
			Throw
		Catch ex As Exception
			Dim myError As New thrownError()
			myError.errorProcedure = "parseJsonResponse"
			myError.errorString = ex.Message
			myError.errorType = "internal"
			talreVoConnection.errors.Add(myError)
			Throw
		End Try
	End Function

	''' <summary>
	''' The "//" path searches from the document root, not from the found element. The element named
	''' tagName only has to exist. Malformed XML or a missing tag returns Nothing.
	''' </summary>
	Public Shared Function getXMLNodeList(ByVal xmlString As String, ByVal tagName As String, nodeName As String) As System.Xml.XmlNodeList
		getXMLNodeList = Nothing
		Try
			Dim xd As System.Xml.XmlDocument
			xd = New System.Xml.XmlDocument()
			xd.LoadXml(xmlString)
			Dim elementList As System.Xml.XmlNodeList
			Dim elem As System.Xml.XmlNode
			elementList = xd.GetElementsByTagName(tagName)
			elem = elementList.Item(0)
			getXMLNodeList = elem.SelectNodes("//" & nodeName)
		Catch ex As Exception
		End Try
	End Function

	''' <summary>
	''' Returns True only if at least one Error node has a Message child. Any exception stops the
	''' scan and keeps the entries already added.
	''' </summary>
	Public Shared Function handleXMLErrors(ByRef talreVoConnection As connection, ByVal procedure As String, ByVal xmlString As String, Optional ByVal tagName As String = "Errors") As Boolean
		handleXMLErrors = False
		Try
			Dim nodeList As System.Xml.XmlNodeList = getXMLNodeList(xmlString, tagName, "Error")
			If Not IsNothing(nodeList) Then
				Dim cerror As Integer
				cerror = 0
				Dim errorString As String
				errorString = ""
				Do While cerror < nodeList.Count
					If Not nodeList(cerror).SelectSingleNode("./Message") Is Nothing Then
						Dim myError As New thrownError()
						myError.errorString = nodeList(cerror).SelectSingleNode("./Message").InnerText
						myError.errorProcedure = procedure
						myError.errorType = "talreVo V10 API Error"
						talreVoConnection.errors.Add(myError)
						handleXMLErrors = True
					End If
					cerror = cerror + 1
				Loop
			End If
		Catch ex As Exception
			'Do Nothing
		End Try
	End Function
#End Region

#Region "Generic Processing"
	''' <summary>
	''' remove_invalid keeps Chr(10) and Chr(13), so replace_enters still sees them after entity
	''' encoding.
	''' </summary>
	Public Shared Function fixForXML(ByVal xml As String)
		xml = remove_invalid(xml)
		xml = replace_special_chars(xml)
		xml = replace_enters(xml, " ")
		Try
			If Not IsNothing(xml) Then
				xml = xml.Replace("'", "''")
			End If
		Catch ex As Exception
		End Try
		Return xml
	End Function

	''' <summary>
	''' Apostrophes become "&amp;#039;" during encoding, and that is then turned into a doubled
	''' quote, so "O'Neil" becomes "O''Neil". Other symbols stay as entities, for example "-"
	''' becomes "&amp;#45;".
	''' </summary>
	Public Shared Function fixForSQL(ByVal sql As String)
		sql = remove_invalid(sql)
		sql = replace_enters(sql, " ")
		sql = replace_special_chars(sql)
		Try
			If Not IsNothing(sql) Then
				sql = sql.Replace("&#039;", "''")
			End If
		Catch ex As Exception
		End Try
		Return sql
	End Function


	Public Shared Function replace_enters(ByVal line As String, Optional ByVal replaceChar As String = " ")
		' Each single CR and LF is replaced first, so a real CRLF becomes two replacement
		' characters, "a" & vbCrLf & "b" giving "a  b". The later vbCrLf and NewLine steps find
		' nothing left.
		line = line.Replace(Chr(10), replaceChar)
		line = line.Replace(Chr(13), replaceChar)
		' Visual Basic strings have no escape sequences, so these match the literal backslash text
		' as typed.
		line = line.Replace("\n", replaceChar)
		line = line.Replace("\r\n", replaceChar)
		line = line.Replace("\r", replaceChar)
		line = line.Replace(vbCr, replaceChar)
		line = line.Replace(vbCrLf, replaceChar)
		line = line.Replace(vbLf, replaceChar)
		line = line.Replace(Environment.NewLine, replaceChar)
		line = line.Replace(vbCrLf, replaceChar)
		Return line
	End Function


	Public Shared Function replace_special_chars(ByVal line As String, Optional ByVal encode As Boolean = True)
		If (encode) Then
			' & and # are encoded first, so entities made by later steps are left intact.
			line = line.Replace("&", "&amp;")
			line = line.Replace("#", "&#35;")
			line = line.Replace("'", "&#039;")
			line = line.Replace(Chr(34), "&quot;")
			line = line.Replace("<", "&lt;")
			line = line.Replace(">", "&gt;")
			line = line.Replace(Chr(96), "&#96;")
			line = line.Replace("%", "&#37;")
			line = line.Replace("^", "&#94;")
			line = line.Replace("!", "&#33;")
			line = line.Replace("-", "&#45;")
			line = line.Replace(",", "&#44;")
			line = line.Replace("/", "&#47;")
			line = line.Replace("=", "&#61;")
			line = line.Replace("@", "&#64;")
			line = line.Replace("?", "&#63;")

		Else
			' Decoding runs in reverse order with "&amp;" last, so encoded "&#35;" text
			' round-trips. It goes "&#35;" to "&amp;&#35;35;" and back to "&#35;".
			line = line.Replace("&#039;", "'")
			line = line.Replace("&quot;", Chr(34))
			line = line.Replace("&lt;", "<")
			line = line.Replace("&gt;", ">")
			line = line.Replace("&#96;", Chr(96))
			line = line.Replace("&#37;", "%")
			line = line.Replace("&#94;", "^")
			line = line.Replace("&#33;", "!")
			line = line.Replace("&#45;", "-")
			line = line.Replace("&#44;", ",")
			line = line.Replace("&#47;", "/")
			line = line.Replace("&#61;", "=")
			line = line.Replace("&#64;", "@")
			line = line.Replace("&#63;", "?")
			line = line.Replace("&#35;", "#")
			line = line.Replace("&amp;", "&")
		End If
		Return line
	End Function


	''' <summary>
	''' Removes tab and other control characters but keeps LF (10) and CR (13). It also turns "|"
	''' into "-", so cleaned values can no longer carry generateJson's array separator.
	''' </summary>
	Public Shared Function remove_invalid(ByVal line As String, Optional ByVal specialonly As Boolean = False)
		Try
			If Not IsNothing(line) Then
				Dim delChar As Integer

				'Remove ASCII 0-9
				For delChar = 0 To 9
					line = line.Replace(Chr(delChar), "")
				Next

				For delChar = 11 To 12
					line = line.Replace(Chr(delChar), "")
				Next

				For delChar = 14 To 31
					line = line.Replace(Chr(delChar), "")
				Next

				line = line.Replace(Chr(127), "")

				' Chr maps 128 to 255 through the current ANSI code page, so which characters are
				' removed depends on that code page.
				For delChar = 128 To 255
					line = line.Replace(Chr(delChar), "")
				Next

				line = line.Replace("|", "-")

			End If
		Catch ex As Exception
			'Do nothing.  Just in case it gets junk to begin with
		End Try
		Return line
	End Function
#End Region

End Class

#Region "Classes"
''' <summary>
''' Thrown after API faults have been added to the connection's errors, so handlers pass it on
''' without logging again.
''' </summary>
Public Class InternalException : Inherits Exception
	Public Sub New()
	End Sub

	Public Sub New(ByVal message As String)
		MyBase.New(message)
	End Sub

	Public Sub New(ByVal message As String, ByVal e As Exception)
		MyBase.New(message, e)
	End Sub

	Private strExtracrInfo As String
	Public Property ExtarcterrorInfo() As String
		Get
			Return strExtracrInfo
		End Get
		Set(ByVal value As String)
			strExtracrInfo = value
		End Set
	End Property
End Class

''' <summary>
''' One entry in a connection's errors list. The stack trace is filled only by generateJson and
''' generateXML.
''' </summary>
Public Class thrownError
	Property errorString As String = ""
	Property errorType As String = ""
	Property errorProcedure As String = ""
	Property stackTrace As String = ""
End Class

Public Class VersionResult
	Property VersionNumber As String
	Property Country As String
End Class

''' <summary>
''' In generateJson, type must be exactly "Integer", "String", "Double", "Boolean" or "Array" to
''' choose a conversion. The value property is untyped, so it is converted at use.
''' </summary>
Public Class ExtraList
	Property key As String = ""
	Property value = ""
	Property type As String = ""
End Class

Public Class ErrorResult
	''' <summary>
	''' XmlIgnore only affects XmlSerializer, and Newtonsoft still fills faultCode and faultString
	''' from the JSON "error" object.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore>
	Property faultCode As Integer = 0
	<System.Xml.Serialization.XmlIgnore>
	Property faultString As String = ""
	Property ErrorType As String = ""
	Property Message As String = ""
	Property json As String = ""
End Class

Public Class CompaniesResult
	Property CompanyID As String = ""
	Property CompanyName As String = ""
End Class

#End Region
