Imports System.Data.SqlClient
Imports System.Environment
Imports Newtonsoft.Json
Imports IniParser
Imports System.Drawing.Printing


Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

#Region "Webservice Controls"

#End Region

End Class
