''' <summary>The popups: search document, search material, request document, used materials.</summary>
Public Class PopupTests
    ''' <summary>Clicks the page's button and opens the popup that its script opens.</summary>
    Private Shared Function OpenPopup(ByVal page As Browser, ByVal button As String) As Browser
        ' Uses the first window.open URL in the response and loads it in a separate browser signed
        ' in as staff 1, relative to the Inventory folder.
        page.Click(button)
        Dim popup As Browser = Browser.SignIn(1)
        popup.Open(Browser.Root & "Inventory/" & Regex.Match(page.Html, "window\.open\('([^']*)'").Groups(1).Value)
        Return popup
    End Function

    ''' <summary>Follows the pick whose text is given, as window.opener.location would.</summary>
    Private Shared Sub Pick(ByVal popup As Browser, ByVal page As Browser, ByVal text As String)
        ' Reads the onclick script of the element whose text is given, checks that it closes the
        ' popup, then loads its opener URL into the page's browser.
        Dim script As String = WebUtility.HtmlDecode(Regex.Match(popup.Html, "onclick=""([^""]*)"">" & text & "<").Groups(1).Value)
        Assert.EndsWith("';window.close();return false;", script)
        page.Open(Browser.Root & "Inventory/" & Regex.Match(script, "window\.opener\.location='([^']*)'").Groups(1).Value)
    End Sub

    <Fact>
    Public Sub SearchDocument_FiltersByNumberAndOpensThePick()
        Dim page As Browser = Browser.SavedDocument(1)
        Dim number As String = page.Text("lbDocumentNumber")
        ' Creating a new document makes the saved one no longer the current one; the popup lists
        ' AJ documents but not the request document RQ000002.
        page.Click("btnCreateDocument")
        Dim popup As Browser = OpenPopup(page, "btnSeachDocument")
        Assert.Contains(">" & number & "<", popup.Html)
        Assert.DoesNotContain(">RQ000002<", popup.Html)
        popup.Click("btnSearch", "txtSearch", number)
        ' Searching by number narrows the list to exactly one AJ document.
        Assert.Equal(1, Regex.Matches(popup.Html, ">AJ\d+<").Count)
        Pick(popup, page, number)
        ' The pick reopens the saved document at Action=1 with the staff ID carried over, still
        ' showing Saved.
        Assert.Equal("1", page.Query("Action"))
        Assert.Equal("1", page.Query("StaffID"))
        Assert.Equal(number, page.Text("lbDocumentNumber"))
        Assert.Equal("Saved", page.Text("lbDocumentStatus"))

        popup.Click("btnSearch", "txtSearch", "no such number")
        ' A search that matches nothing shows "No data found".
        Assert.Equal("No data found", popup.Text("lbResult"))
    End Sub

    <Fact>
    Public Sub SearchMaterials_FiltersByCodeOrNameAndBringsThePickBack()
        Dim page As Browser = Browser.SavedDocument(1)
        Dim popup As Browser = OpenPopup(page, "btnSearchMaterial")
        ' "oil" matches the name of M002 but not M001; the pick comes back at Action=2 with the
        ' lookup for M002 already done.
        popup.Click("btnSearch", "txtSearch", "oil")
        Assert.Contains(">M002<", popup.Html)
        Assert.DoesNotContain(">M001<", popup.Html)
        Pick(popup, page, "M002")
        Assert.Equal("2", page.Query("Action"))
        Assert.Equal("M002", page.Field("txtCode"))
        Assert.Equal("Cooking Oil", page.Text("lbMaterialName"))
        Assert.Equal("40.00 Litre", page.Text("lbMaterialStock"))
        Assert.DoesNotContain("disabled=""disabled""", page.Tag("btnSaveMaterial"))
    End Sub

    <Fact>
    Public Sub SearchRequestDocument_PickCreatesANewDocument()
        Dim page As Browser = Browser.SavedDocument(1)
        Dim documentID As Integer = CInt(page.Query("DocumentID"))
        Dim popup As Browser = OpenPopup(page, "btnSearchRequestDocument")
        Assert.Contains(">Approved<", popup.Html)
        ' Picking an approved request document creates a new working document whose ID is higher
        ' than the saved one's.
        Pick(popup, page, "RQ000002")
        Assert.Equal("2", page.Query("Action"))
        Assert.True(CInt(page.Query("DocumentID")) > documentID)
        Assert.Equal("Working", page.Text("lbDocumentStatus"))
    End Sub

    <Fact>
    Public Sub UsedMaterials_ListsTheDocumentsMaterials()
        Dim page As Browser = Browser.SavedDocument(1)
        Dim popup As Browser = OpenPopup(page, "btnCreateDocumentfromTemplate")
        ' The popup shows "No data found" until the document has a line.
        Assert.Equal("No data found", popup.Text("lbResult"))
        page.Click("txtCode", "txtCode", "M003")
        page.Click("btnSaveMaterial", "txtAmount", "280", "txtPricePerUnit", "1120")
        popup = OpenPopup(page, "btnCreateDocumentfromTemplate")
        ' After the line is added, the row shows the material's code, name and unit, the old stock
        ' and value (300 pieces, 1200.00) and the new amount and value (280, 1120).
        Assert.Contains("<tr><td>M003</td><td>Egg</td><td>Piece</td><td>300.00 Piece</td><td>1200.00</td><td>280.00</td><td>1120.00</td></tr>", popup.Html)
    End Sub
End Class
