' The lines of an issued document, added, edited and deleted through the edit row; then the rules they rest on.
Public Class LineTests

    <Fact>
    Public Sub TypeACode_FillsTheEditRow_AnUnknownOneShowsNoData()
        ' Typing a code posts back with txtCode as the event target; the edit row then shows paper
        ' cups at one unit of its default unit's price with no discount, 1 × 120 = 120.00.
        Dim browser As Browser = Browser.SignedIn().NewIssuedDocument().PostBack("txtCode", "txtCode", "M003")
        Assert.Equal({"Paper cups", "1.00", "120.00", "0.00", "120.00"}, {browser.Text("lbMaterialName"), browser.Value("txtAmount"), browser.Value("txtPricePerUnit"), browser.Value("txtDiscount"), browser.Text("lbTotal")})
        ' Unit 2 is preselected as the default, along with VAT type 1, which adds nothing, as the
        ' 120.00 total shows.
        Assert.Equal({"2", "1"}, {browser.Selected("ddlUnit"), browser.Selected("ddlVAT")})
        Assert.Contains("<option value=""1"">Piece</option>", browser.Html)
        Assert.False(browser.IsDisabled("btnSaveMaterial"))

        ' An unknown code shows "No Data" in red and disables saving the line.
        browser.PostBack("txtCode", "txtCode", "NOPE")
        Assert.Equal("No Data", browser.Text("lbMaterialName"))
        Assert.Contains("id=""lbMaterialName"" style=""color:Red;""", browser.Html)
        Assert.True(browser.IsDisabled("btnSaveMaterial"))

        ' A material's name is shown as text, in the edit row and in its line.
        Using objCnn As MySqlConnection = Connection()
            ' INSERT IGNORE lets the rows already exist from an earlier run.
            Call New CDBUtil().sqlExecute("INSERT IGNORE INTO materials VALUES (4, 'M004', 'Cups <12 oz>', 0, 1)", objCnn)
            Call New CDBUtil().sqlExecute("INSERT IGNORE INTO materialunit VALUES (4, 1, 2, 1)", objCnn)
        End Using
        ' The label's text comes back decoded, while the raw table cell stays encoded, so the
        ' angle brackets are shown as text and not read as markup.
        Assert.Equal("Cups <12 oz>", browser.PostBack("txtCode", "txtCode", "M004").Text("lbMaterialName"))
        Assert.Equal("Cups &lt;12 oz&gt;", browser.PostBack("btnSaveMaterial").Lines()(2)(3))
    End Sub

    <Fact>
    Public Sub PickAMaterialInTheSearch_FillsTheEditRow()
        Dim browser As Browser = Browser.SignedIn().NewIssuedDocument()
        browser.Open(browser.PostBack("btnSearchMaterial").WindowOpened)
        browser.Open(browser.Link("M001"))
        ' Picking M001 reopens the page at Action=2 with selMaterial and the material code placed
        ' ahead of the document's keys.
        Assert.Matches("Action=2&selMaterial=1&MaterialCode=M001&DocumentID=\d+&DocumentShopID=2&", browser.Url)
        ' For coffee, 1 × 350 with VAT type 2 gives 350 × 1.07 = 374.50.
        Assert.Equal({"Coffee beans", "1.00", "350.00", "374.50"}, {browser.Text("lbMaterialName"), browser.Value("txtAmount"), browser.Value("txtPricePerUnit"), browser.Text("lbTotal")})
        Assert.Equal("2", browser.Selected("ddlVAT"))
        ' A page opened with another Action hands it on to the search as it is.
        Assert.StartsWith("SearchMaterials.aspx?Action=it%27s&", browser.Page("Action=it's").PostBack("btnSearchMaterial").WindowOpened)
    End Sub

    <Fact>
    Public Sub ChangeTheUnit_TakesItsPrice()
        ' Choosing unit 1 of paper cups takes that unit's own price, 1.50, in place of 120.00.
        Dim browser As Browser = Browser.SignedIn().NewIssuedDocument().PostBack("txtCode", "txtCode", "M003").PostBack("ddlUnit", "ddlUnit", 1)
        Assert.Equal({"1", "1.50"}, {browser.Selected("ddlUnit"), browser.Value("txtPricePerUnit")})
    End Sub

    <Fact>
    Public Sub SaveMaterial_AddsTheLineAsTypedWithItsTotals_ItsEditRowKeepsThePercent()
        Dim browser As Browser = Browser.SignedIn().NewIssuedDocument().PostBack("txtCode", "txtCode", "M003").PostBack("ddlUnit", "ddlUnit", 1)
        ' 4 × 2.50 = 10.00; discount type 2 is a percent, so 10% takes off 1.00 and leaves 9.00;
        ' VAT type 2 adds 0.63, giving 9.63.
        browser.PostBack("btnSaveMaterial", "txtAmount", "4", "txtPricePerUnit", "2.50", "txtDiscount", "10", "ddlDiscount", 2, "ddlVAT", 2)
        Assert.Equal({"M003", "Paper cups", "4.00", "Piece", "2.50", "1.00", "V", "9.63"}, browser.Lines()(2).Skip(2).Take(8))
        ' Sub total 700 + 280 + 10 = 990.00; minus the 1.00 discount gives 989.00; VAT is 49.00 on
        ' coffee plus 0.63 = 49.63; grand total 989 + 49.63 = 1,038.63.
        Assert.Equal({"990.00", "1.00", "989.00", "49.63", "1,038.63"}, {"lbSubTotal", "lbDiscount", "lbNetPrice", "lbTotalVAT", "lbGrandTotal"}.Select(Function(id) browser.Text(id)))
        browser.Open(browser.Link("M003"))
        ' Reopening the line shows the discount as the typed percent, 10, rather than its 1.00
        ' amount.
        Assert.Equal({"10.00", "2", "9.63"}, {browser.Value("txtDiscount"), browser.Selected("ddlDiscount"), browser.Text("lbTotal")})
    End Sub

    <Fact>
    Public Sub EditALine_ShowsItsValuesThenUpdatesOrCancels()
        Dim browser As Browser = Browser.SignedIn().NewIssuedDocument()
        ' The sugar line's edit link opens Action=3 with ModeEdit=1 and the line's DocDetailID.
        Dim query As String = Regex.Match(browser.Link("M002"), "Action=3&ModeEdit=1&DocDetailID=\d+&DocumentID=\d+&DocumentShopID=2").Value
        browser.Page(query)
        ' In edit mode the price shows four decimals, and the line being edited leaves the table,
        ' so only the other line is listed.
        Assert.Equal({"M002", "10.00", "28.0000", "0.00", "280.00"}, {browser.Value("txtCode"), browser.Value("txtAmount"), browser.Value("txtPricePerUnit"), browser.Value("txtDiscount"), browser.Text("lbTotal")})
        Assert.Equal(1, browser.Lines().Length)
        ' Cancelling the edit returns to Action=2 with the line unchanged.
        Assert.Contains("Action=2&", browser.PostBack("btnCancelMaterial").Url)
        Assert.Equal("280.00", browser.Lines()(1)(9))

        ' 5 × 28 = 140, and discount type 1 takes off 3 as an amount, giving 137.00; sugar gets no
        ' VAT mark.
        browser.Page(query).PostBack("btnSaveMaterial", "txtAmount", "5", "txtDiscount", "3", "ddlDiscount", 1)
        Assert.Equal({"M002", "Sugar", "5.00", "Kg", "28.00", "3.00", "N", "137.00"}, browser.Lines()(1).Skip(2).Take(8))
        Assert.Equal(2, browser.Lines().Length)
    End Sub

    <Fact>
    Public Sub Delete_RemovesTheCheckedLines()
        Dim browser As Browser = Browser.SignedIn().NewIssuedDocument().PostBack("txtCode", "txtCode", "M003").PostBack("btnSaveMaterial")
        ' The checkbox values are the lines' DocDetailIDs in table order: coffee, sugar, paper
        ' cups.
        Dim ids As String() = Regex.Matches(browser.Html, "name=""chk"" value=""(\d+)""").Cast(Of Match)().Select(Function(found) found.Groups(1).Value).ToArray()
        ' Checking the first and the third deletes coffee and paper cups, which leaves sugar alone
        ' at 280.00.
        browser.PostBack("btnDelete", "chk", ids(0), "chk", ids(2))
        Assert.Equal({"M002"}, browser.Lines().Select(Function(line) line(2)))
        Assert.Equal("280.00", browser.Text("lbGrandTotal"))
    End Sub

    ' The rules they rest on, through the module as the page calls it.
    <Fact>
    Public Sub LineTotal_DiscountAsAmountOrPercent_VATAddedForTypeTwoOnly()
        Using objCnn As MySqlConnection = Connection()
            Dim objInv = NewModule(objCnn)
            ' 4 × 25 = 100, and taking off 10 gives 90.
            Assert.Equal(90D, objInv.CalculateMaterialTotalPrice(4, 25, 10, False, 0))
            ' With 100 before discount, 10 as an amount or as 10% takes off the same 10, so the
            ' Boolean does not change this result, and VAT type 1 adds nothing.
            Assert.Equal(90D, objInv.CalculateMaterialTotalPrice(4, 25, 10, True, 1))
            ' VAT type 2 adds 7%: 90 × 1.07 = 96.3.
            Assert.Equal(96.3D, objInv.CalculateMaterialTotalPrice(4, 25, 10, True, 2))
        End Using
    End Sub

    <Fact>
    Public Sub MaterialUnits_EachWithItsPriceAndTheDefault_NoneForMaterialZero()
        Using objCnn As MySqlConnection = Connection()
            Dim objInv = NewModule(objCnn)
            Dim units = objInv.GetMaterialUnitNameForAddUpdateDocDetail(New Document_Data, -1, 3, False, 2)
            ' Material 3 has two units, each with its own price, and only the 120 one is the
            ' default.
            Assert.Equal({"Piece 1.5 False", "Box 120 True"}, units.Select(Function(unit) unit.UnitLargeName & " " & unit.DefaultPrice.ToString("0.##") & " " & unit.IsDefault))
            ' Material 0 gives an empty list.
            Assert.Empty(objInv.GetMaterialUnitNameForAddUpdateDocDetail(New Document_Data, -1, 0, False, 2))
        End Using
    End Sub

    <Fact>
    Public Sub Lines_ChangeOnlyOnAnIssuedDocument_AndStoreTheUpdatingStaff()
        Using objCnn As MySqlConnection = Connection()
            ' This module acts for staff 2, while the document itself is made by a module for
            ' staff 1.
            Dim objInv = NewModule(objCnn, 2)
            Dim docData As New Document_Data, resultText As String = ""
            NewModule(objCnn).NewRODocumentFromTransfer(25, NewApprovedTransfer(), 1, 2, 2, 1, docData, resultText)
            ' A line cannot be added to a draft.
            Assert.False(objInv.AddDocDetailForRODocument(docData, 3, 1, 2, 120, 0, 0, 1, resultText))
            Assert.Equal("Only the lines of an issued document can be changed", resultText)
            objInv.SaveROFromTransferDocumentDataIntoDB(docData, Today, "", "", resultText)
            Assert.True(objInv.AddDocDetailForRODocument(docData, 3, 1, 2, 120, 0, 0, 1, resultText))
            ' The two transfer lines plus the new one make 3, and UpdateStaffID becomes the
            ' module's staff 2.
            Assert.Equal({3, 2}, {docData.DocDetailList.Count, docData.UpdateStaffID})
            objInv.CancelDocument(docData, resultText)
            ' Once the document is cancelled, deleting a line is refused.
            Assert.False(objInv.DeleteDocDetail({docData.DocDetailList(0).DocDetailID}, docData, resultText))
        End Using
    End Sub
End Class
