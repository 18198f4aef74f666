' Plain data holders for job and inventory journal records, shaped for XML serialization.
' Attributes rename some properties to other element names and exclude integer IDs and nested
' objects from the XML. The XML form therefore carries flat strings and numbers, while the nested
' objects exist only in memory. Scalar properties default to zero or empty strings; object and
' list properties start as Nothing.
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports Newtonsoft.Json

#Region "Job Classes"

Public Class JobResult

    ''' <summary>
    ''' JobID is left out of the XML form, so JobNo is the only job identifier there.
    ''' </summary>
    <XmlIgnore()> Public Property JobID As Integer = 0
    Public Property JobNo As String = ""
    Public Property Description As String = ""
    Public Property Notes As String = ""
    ''' <summary>
    ''' The serialized "Type" element comes from the integer ProjectType, not this object, so the
    ''' two can disagree unless both are set together.
    ''' </summary>
    <XmlIgnore()> Public Property Type As JobTypeResult
    <XmlElement(ElementName:="Type")> Public Property ProjectType As Integer = 0
    Public Property SalesPerson As String = ""
    Public Property ProjectManger As String = ""
    <XmlElement(ElementName:="DateIssued")> Public Property IssuedDate As String = ""
    Public Property DueDate As String = ""
    Public Property QuoteNo As String = ""
    Public Property RequestNo As String = ""
    ''' <summary>
    ''' The XML Stage, LocationName and CompanyName elements come from these flat strings, because
    ''' the Stage, Site and Customer objects below are ignored.
    ''' </summary>
    <XmlElement(ElementName:="Stage")> Public Property v10Stage As String = ""
    <XmlElement(ElementName:="LocationName")> Public Property v10Site As String = ""
    <XmlElement(ElementName:="CompanyName")> Public Property v10CompanyName As String = ""
    <XmlIgnore()> Public Property Site As JobSiteResult
    <XmlIgnore()> Public Property Sections As IList(Of JobSectionResult)
    <XmlIgnore()> Public Property Stage As JobStageResult
    <XmlIgnore()> Public Property Customer As JobCustomerResult
    Public Property json As String = ""

End Class


Public Class JobTypeResult

    Public Property TypeID As Integer = 0
    Public Property TypeName As String = ""


End Class


Public Class JobCustomerResult

    Public Property CompanyName As String = ""


End Class

Public Class JobStageResult

    Public Property StageID As String = ""
    Public Property StageName As String = ""


End Class

Public Class JobSiteResult

    Public Property SiteName As String = ""


End Class

Public Class JobSectionResult

    Public Property SectionName As String = ""
    ''' <summary>
    ''' Departments has no XmlIgnore, so it is serialized whenever it is set.
    ''' </summary>
    Public Property Departments As IList(Of JobDepartmentResult)

End Class

Public Class JobContactResult

    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property PhoneNumber As String = ""

End Class

Public Class JobDepartmentResult

    Public Property DepartmentID As Integer = 0
    Public Property DepartmentSectionID As Integer = 0
    Public Property DepartmentName As String = ""
    Public Property DepartmentHeader As String = ""
    ''' <summary>
    ''' Amounts are Double here, while InventoryJournalResult keeps Amount as a string.
    ''' </summary>
    Public Property AmountExTax As Double = 0
    Public Property AmountIncTax As Double = 0
    Public Property Description As String = ""
    Public Property Notes As String = ""


    ''Properties used for interbranching/
    Public Property Site As JobSiteResult
   
End Class

#End Region

#Region "Inventory Journal Classes"

Public Class InventoryJournalResult

    ''' <summary>
    ''' The XML JournalNo element is written from JournalNoString, so this integer and that string
    ''' must be kept in step by the caller.
    ''' </summary>
    <XmlIgnore()> Public Property JournalNo As Integer = 0
    <XmlElement(ElementName:="JournalNo")> Public Property JournalNoString As String = ""
    Public Property DateIssued As String = ""
    Public Property Description As String = ""
    Public Property Amount As String = ""
    Public Property InventoryAccountNo As String = ""
    Public Property AccountNo As String = ""
    Public Property json As String = ""
    Public Property type As String = ""


End Class

#End Region
