' Defines a job record and its nested parts for XML output through System.Xml.Serialization. Only
' JobResult carries serializer attributes. Its object-valued members (type, site, stage, customer
' and sections) are excluded from the XML. Flat integer or string properties stand in for them
' under the element names Type, LocationName, Stage and CompanyName. A value held only in a nested
' object therefore reaches the XML only if it is copied into the matching flat property before
' serializing. The nested classes, down to departments with Double amounts inside sections, are
' read directly from the object.
Imports System.Xml.Serialization

Public Class JobResult
    Public Sub New()

    End Sub
    ''' <summary>
    ''' JobID is left out of the XML, so within the serialized job only JobNo identifies it.
    ''' </summary>
    <XmlIgnore> Public Property JobID As Integer = 0
    Public Property JobNo As String = ""
    Public Property Description As String = ""
    Public Property Notes As String = ""
    <XmlIgnore> Public Property Type As JobTypeResult
    ''' <summary>
    ''' An Integer that is written as the Type element, while the Type object above is ignored.
    ''' </summary>
    <XmlElement(ElementName:="Type")> Public Property ProjectType As Integer = 0
    Public Property SalesPerson As String = ""
    Public Property ProjectManger As String = ""
    <XmlElement(ElementName:="DateIssued")> Public Property IssuedDate As String = ""
    Public Property DueDate As String = ""
    Public Property QuoteNo As String = ""
    Public Property RequestNo As String = ""
    <XmlElement(ElementName:="Stage")> Public Property v10Stage As String = ""
    <XmlElement(ElementName:="LocationName")> Public Property v10Site As String = ""
    <XmlElement(ElementName:="CompanyName")> Public Property v10CompanyName As String = ""
    <XmlIgnore> Public Property Site As JobSiteResult
    ''' <summary>
    ''' IList is an interface, which XmlSerializer cannot serialize, so this member has to stay
    ''' ignored while its declared type is an interface.
    ''' </summary>
    <XmlIgnore> Public Property Sections As IList(Of JobSectionResult)
    <XmlIgnore> Public Property Stage As JobStageResult
    <XmlIgnore> Public Property Customer As JobCustomerResult
    Public Property json As String = ""
End Class


Public Class JobTypeResult
    Public Sub New()

    End Sub

    Public Property TypeID As Integer = 0
    Public Property TypeName As String = ""
End Class

Public Class JobCustomerResult
    Public Sub New()

    End Sub

    Public Property CompanyName As String = ""
End Class

Public Class JobStageResult
    Public Sub New()

    End Sub

    Public Property StageID As String = ""
    Public Property StageName As String = ""
End Class

Public Class JobSiteResult
    Public Sub New()

    End Sub

    Public Property SiteName As String = ""
End Class

Public Class JobSectionResult
    Public Sub New()

    End Sub

    Public Property SectionName As String = ""
    Public Property Departments As IList(Of JobDepartmentResult)
End Class

Public Class JobContactResult
    Public Sub New()

    End Sub

    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property PhoneNumber As String = ""
End Class

Public Class JobDepartmentResult
    Public Sub New()

    End Sub

    Public Property DepartmentID As Integer = 0
    Public Property DepartmentSectionID As Integer = 0
    Public Property DepartmentName As String = ""
    Public Property DepartmentHeader As String = ""
    Public Property AmountExTax As Double = 0.0
    Public Property AmountIncTax As Double = 0.0
    Public Property Description As String = ""
    Public Property Notes As String = ""
    Public Property Site As JobSiteResult
End Class
