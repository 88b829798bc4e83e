''' <summary>The lines of a saved document: look up, unit, add, edit, delete; approve and cancel move stock and cost.</summary>
Public Class LineTests
    Private Shared Sub AddLine(ByVal browser As Browser, ByVal code As String, ByVal amount As String, ByVal cost As String)
        ' Posting txtCode as the event target runs the material lookup, which fills the unit,
        ' stock and cost; the save then overrides the amount and the cost.
        browser.Click("txtCode", "txtCode", code)
        browser.Click("btnSaveMaterial", "txtAmount", amount, "txtPricePerUnit", cost)
    End Sub

    ''' <summary>DocDetailID:ProductID:ProductAmount:ProductNetPrice:AdjustLinkGroup of each line, in order.</summary>
    Private Shared Function Lines(ByVal browser As Browser) As String
        ' Each line comes out as, e.g., "1:1:-250.00:-5000.00:1", and lines are joined with spaces
        ' in DocDetailID order.
        Return CStr(Browser.Scalar("SELECT GROUP_CONCAT(CONCAT_WS(':', DocDetailID, ProductID, ROUND(ProductAmount, 2), ROUND(ProductNetPrice, 2), AdjustLinkGroup)" &
                                   " ORDER BY DocDetailID SEPARATOR ' ') FROM docdetail WHERE DocumentID = @p0", browser.Field("hdfDocumentID")))
    End Function

    Private Shared Function EditLink(ByVal browser As Browser, ByVal code As String) As String
        ' Finds the Action=3 edit link whose text is the material code and decodes its &amp; so
        ' the URL can be opened.
        Return WebUtility.HtmlDecode(Regex.Match(browser.Html, "href=""(AddReduceStockAndCost_New.aspx\?Action=3[^""]*)"">" & code & "<").Groups(1).Value)
    End Function

    <Fact>
    Public Sub LookUp_KnownCode_ShowsNameUnitStockAndCost()
        Dim manager As Browser = Browser.SavedDocument(1)
        ' M001 has 250 Kg in stock at 20.00 per Kg, so the amount defaults to the stock, 250.00,
        ' and the price defaults to 250 × 20 = 5000.00.
        manager.Click("txtCode", "txtCode", "M001")
        Assert.Equal("Flour", manager.Text("lbMaterialName"))
        Assert.Contains("<option selected=""selected"" value=""1"">Kg</option>", manager.Options("ddlUnit"))
        Assert.Contains(">Bag 25 Kg<", manager.Options("ddlUnit"))
        Assert.Contains("id=""lbMaterialStock""><span style=""color:blue;"">250.00 Kg</span>", manager.Html)
        Assert.Contains("id=""lbMaterialCost""><span style=""color:blue;"">20.00</span>", manager.Html)
        Assert.Equal("250.00", manager.Field("txtAmount"))
        Assert.Equal("5000.00", manager.Field("txtPricePerUnit"))
        Assert.DoesNotContain("disabled=""disabled""", manager.Tag("btnSaveMaterial"))
    End Sub

    <Fact>
    Public Sub LookUp_UnknownCode_ShowsNoDataAndDisablesSave()
        Dim manager As Browser = Browser.SavedDocument(1)
        manager.Click("txtCode", "txtCode", "NOPE")
        Assert.Equal("No Data", manager.Text("lbMaterialName"))
        Assert.Contains("color:Red", manager.Tag("lbMaterialName"))
        Assert.Contains("disabled=""disabled""", manager.Tag("btnSaveMaterial"))
    End Sub

    <Fact>
    Public Sub ChangeUnit_ShowsStockAndCostInThatUnit()
        Dim manager As Browser = Browser.SavedDocument(1)
        manager.Click("txtCode", "txtCode", "M001")
        ' Unit 2 holds 25 Kg, so 250 Kg shows as 250 / 25 = 10.00 bags and the cost as 20 × 25 =
        ' 500.00 per bag.
        manager.Click("ddlUnit", "ddlUnit", "2")
        Assert.Equal("10.00 Bag 25 Kg", manager.Text("lbMaterialStock"))
        Assert.Equal("500.00", manager.Text("lbMaterialCost"))
        Assert.Equal("10.00", manager.Field("txtAmount"))
    End Sub

    <Fact>
    Public Sub AddLine_WritesTheOldAndNewRowsAndShowsOneRow()
        Dim manager As Browser = Browser.SavedDocument(1)
        ' One added line writes two docdetail rows that share AdjustLinkGroup 1: the first takes
        ' out the current stock and value (-250, -5000), the second puts in the new amount and
        ' cost (300, 6600).
        AddLine(manager, "M001", "300", "6600")
        Assert.Equal("2", manager.Query("Action"))
        Assert.Equal("1:1:-250.00:-5000.00:1 2:1:300.00:6600.00:1", Lines(manager))
        ' The two rows show as one table row: line number, code, name, old stock, old cost, new
        ' amount, new price and unit.
        Dim row As String = Regex.Replace(Regex.Match(manager.Html, "<tr class=""row1"".*?</tr>").Value, "(\s*<[^>]*>\s*)+", "|")
        Assert.Equal("|1|M001|Flour|250.00 Kg|20.00|300.00|6600.00|Kg|", row)
    End Sub

    <Fact>
    Public Sub EditLine_SavesThatLineOrCancelsBack()
        Dim manager As Browser = Browser.SavedDocument(1)
        AddLine(manager, "M002", "45", "2700")
        Dim before As String = Lines(manager)
        ' The edit link reopens the page at Action=3 with the line's code filled in; cancelling
        ' returns to Action=2 and leaves the rows as they were.
        manager.Open(Browser.Root & "Inventory/" & EditLink(manager, "M002"))
        Assert.Equal("M002", manager.Field("txtCode"))
        manager.Click("btnCancelMaterial")
        Assert.Equal("2", manager.Query("Action"))
        Assert.Equal(before, Lines(manager))

        manager.Open(Browser.Root & "Inventory/" & EditLink(manager, "M002"))
        ' M002 has 40 Litre in stock, and unit 4 holds 5 L, so its stock shows as 40 / 5 = 8.00
        ' cans.
        manager.Click("ddlUnit", "ddlUnit", "4")
        Assert.Equal("8.00 Can 5 L", manager.Text("lbMaterialStock"))
        manager.Click("btnSaveMaterial", "txtAmount", "10", "txtPricePerUnit", "3000")
        Assert.Equal("2", manager.Query("Action"))
        ' Saving the edit rewrites the same pair in place at DocDetailIDs 1 and 2: the first row
        ' keeps the -40 and -2400 taken out, and the second row now holds 10 cans at 3000 with
        ' UnitID 4.
        Assert.Equal("1:2:-40.00:-2400.00:1 2:2:10.00:3000.00:1", Lines(manager))
        Assert.Equal(4, CInt(Browser.Scalar("SELECT UnitID FROM docdetail WHERE DocumentID = @p0 AND DocDetailID = 2", manager.Field("hdfDocumentID"))))
    End Sub

    <Fact>
    Public Sub DeleteLines_ThenAddAndEdit_KeepsTheNumbering()
        Dim manager As Browser = Browser.SavedDocument(1)
        AddLine(manager, "M001", "260", "5200")
        AddLine(manager, "M002", "41", "2460")
        AddLine(manager, "M003", "290", "1160")
        ' chk is posted twice, with values 1 and 3; the expected rows show that this removes the
        ' M001 and M002 pairs and renumbers the M003 pair from DocDetailID 1 with group 1.
        manager.Click("btnDelete", "chk", "1", "chk", "3")
        Assert.Equal("1:3:-300.00:-1200.00:1 2:3:290.00:1160.00:1", Lines(manager))
        AddLine(manager, "M002", "42", "2520")
        manager.Open(Browser.Root & "Inventory/" & EditLink(manager, "M002"))
        manager.Click("btnSaveMaterial", "txtAmount", "43", "txtPricePerUnit", "2580")
        ' The pair added after the delete takes DocDetailIDs 3 and 4 with group 3, and editing it
        ' rewrites those rows without renumbering them.
        Assert.Equal("1:3:-300.00:-1200.00:1 2:3:290.00:1160.00:1 3:2:-40.00:-2400.00:3 4:2:43.00:2580.00:3", Lines(manager))
    End Sub

    <Fact>
    Public Sub Approve_AdjustsStockAndCost_CancelPutsThemBack()
        ' The document is made in inventory 2; after approving, the lookup of M003 there shows the
        ' line's 60 pieces and a cost of 270 / 60 = 4.50.
        Dim kitchen As Browser = Browser.SavedDocument(1, 2)
        kitchen.Click("txtCode", "txtCode", "M003")
        Dim stockBefore As String = kitchen.Text("lbMaterialStock")
        Dim costBefore As String = kitchen.Text("lbMaterialCost")
        kitchen.Click("btnSaveMaterial", "txtAmount", "60", "txtPricePerUnit", "270")
        kitchen.Click("btnAppove")
        Assert.Equal("Approved", kitchen.Text("lbDocumentStatus"))

        Dim lookUp As Browser = Browser.SavedDocument(1, 2)
        lookUp.Click("txtCode", "txtCode", "M003")
        Assert.Equal("60.00 Piece", lookUp.Text("lbMaterialStock"))
        Assert.Equal("4.50", lookUp.Text("lbMaterialCost"))

        kitchen.Click("btnCancelDocment")
        Assert.Equal("Cancelled", kitchen.Text("lbDocumentStatus"))
        ' Reloading the URL drops the posted state, so the next lookup reads the restored stock
        ' and cost afresh.
        lookUp.Open(lookUp.Url)
        lookUp.Click("txtCode", "txtCode", "M003")
        Assert.Equal(stockBefore, lookUp.Text("lbMaterialStock"))
        Assert.Equal(costBefore, lookUp.Text("lbMaterialCost"))
    End Sub
End Class
