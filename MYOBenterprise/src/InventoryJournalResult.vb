''' <summary>
''' Holds one inventory journal row as strings. For XML serialization, the integer JournalNo is
''' skipped and JournalNoString is written under the element name JournalNo instead.
''' </summary>
Public Class InventoryJournalResult
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property JournalNo As Integer = 0
    <System.Xml.Serialization.XmlElement(ElementName:="JournalNo")> _
    Public Property JournalNoString As String = ""
    Public Property DateIssued As String = ""
    Public Property Description As String = ""
    Public Property Amount As String = ""
    Public Property InventoryAccountNo As String = ""
    Public Property AccountNo As String = ""
    Public Property json As String = ""
End Class
