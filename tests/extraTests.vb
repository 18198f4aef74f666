Imports sellaRio

Public Class extraTests

    ''' <summary>
    ''' Gives a connection with fixed credentials and only its edition set; establishConnection is
    ''' never called here, so these tests check the request builders and text helpers on their own.
    ''' </summary>
    Private Function newConnection(edition As String) As connection
        Dim talreVo As New connection("user", "pass", "localhost")
        talreVo.edition = edition
        Return talreVo
    End Function

    <Fact>
    Public Sub GenerateXmlWritesLoginAndProcedure()
        ' The assertion compares from "<Details>" onward, so anything generateXML writes before
        ' that element is ignored; the login block comes first, then the procedure element holding
        ' CompanyID and then each extra in list order.
        Dim talreVo = newConnection("E")
        talreVo.companyID = 3
        Dim extras As New List(Of ExtraList) From {New ExtraList With {.key = "ClientID", .value = "7"}}
        Dim xml As String = extra.generateXML(talreVo, "RequestClient", extras, "3")
        Assert.Equal("<Details><Login><User>user</User><Pass>pass</Pass></Login><RequestClient><CompanyID>3</CompanyID><ClientID>7</ClientID></RequestClient></Details>", xml.Substring(xml.IndexOf("<Details>")))
    End Sub

    <Fact>
    Public Sub GenerateXmlRefusesAnUnknownEditionAndAnEmptyProcedure()
        ' An edition other than "E" must throw, and an empty procedure name must both throw and
        ' leave exactly one entry in errors.
        Assert.ThrowsAny(Of Exception)(Function() extra.generateXML(newConnection("X"), "RequestClient"))
        Dim talreVo = newConnection("E")
        Assert.ThrowsAny(Of Exception)(Function() extra.generateXML(talreVo, ""))
        Assert.Single(talreVo.errors)
    End Sub

    <Fact>
    Public Sub GenerateJsonWritesTypedParamsAndRefusesAnEmptyProcedure()
        Dim talreVo = newConnection("E")
        Dim extras As New List(Of ExtraList) From {
            New ExtraList With {.key = "ID", .value = "5", .type = "Integer"},
            New ExtraList With {.key = "IDs", .value = "1|2", .type = "Array"},
            New ExtraList With {.key = "Skipped", .value = "x", .type = "Other"}}
        ' Each extra's type decides its JSON form: "Integer" becomes a number, "Array" splits
        ' "1|2" on the pipe so item 1 is "2", and the unknown type "Other" is left out of params.
        Dim json = Newtonsoft.Json.Linq.JObject.Parse(extra.generateJson(talreVo, "CustomerRetrieve", extras, "2"))
        Assert.Equal("CustomerRetrieve", json("method").ToString())
        Assert.Equal(2, CInt(json("params")("CompanyID")))
        Assert.Equal(5, CInt(json("params")("ID")))
        Assert.Equal("2", json("params")("IDs")(1).ToString())
        Assert.Null(json("params")("Skipped"))
        Assert.ThrowsAny(Of Exception)(Function() extra.generateJson(talreVo, ""))
        Assert.Equal("generateJson", talreVo.errors(0).errorProcedure)
    End Sub

    <Fact>
    Public Sub TextHelpersEscapeAndClean()
        ' By default the apostrophe and angle brackets become entities; passing False turns those
        ' entities back into characters.
        Assert.Equal("O&#039;Brien &lt;a&gt;", extra.replace_special_chars("O'Brien <a>"))
        Assert.Equal("a'b <c>", extra.replace_special_chars("a&#039;b &lt;c&gt;", False))
        ' The control character Chr(1) is removed and the apostrophe is doubled for SQL.
        Assert.Equal("O''Brien", extra.fixForSQL("O" & Chr(1) & "'Brien"))
        ' The pipe becomes a hyphen and the bell character Chr(7) is removed.
        Assert.Equal("a-b c", extra.remove_invalid("a|b" & Chr(7) & " c"))
        ' vbCrLf.Substring(1) is a lone line feed, which comes out as a space while the apostrophe
        ' is also escaped.
        Assert.Equal("a&#039;b x", extra.fixForXML("a'b" & vbCrLf.Substring(1) & "x"))
    End Sub

End Class
