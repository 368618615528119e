' The document made from a transfer, found, saved, approved, cancelled and printed; then the rules they rest on.
Public Class DocumentTests

    <Fact>
    Public Sub CreateFromTransfer_MakesADraftWithTheTransfersLines()
        Dim transferID As Integer = NewApprovedTransfer()
        Dim browser As Browser = Browser.SignedIn().NewDocument(transferID)
        ' The draft is already stored, so the page reopens at Action=2 with the new DocumentID.
        Assert.Contains("Action=2&", browser.Url)
        Assert.Equal("Draft", browser.Text("lbDocumentStatus"))
        ' The reference label shows the number of the transfer the draft was made from.
        Assert.Equal(Scalar("SELECT DocumentNumber FROM document WHERE DocumentID=@p0", transferID), browser.Text("lbDocumentRef"))
        ' The inventory names follow the transfer's FromInventoryID 1 and ToInventoryID 2.
        Assert.Equal({"Head office store", "Branch store"}, {browser.Value("txtFromInv"), browser.Value("txtInv")})
        ' From the third cell on: code, name, amount, unit, price, discount, VAT mark, total; 2 ×
        ' 350 = 700, and VAT type 2 adds 7%, giving 749.00.
        Assert.Equal({"M001", "Coffee beans", "2.00", "Kg", "350.00", "0.00", "V", "749.00"}, browser.Lines()(0).Skip(2).Take(8))
        ' Sugar has VAT type 0, so its total stays at 10 × 28 = 280.00.
        Assert.Equal({"M002", "10.00", "280.00"}, {browser.Lines()(1)(2), browser.Lines()(1)(4), browser.Lines()(1)(9)})
    End Sub

    <Fact>
    Public Sub CreateFromATransferThatCannotBeReceived_ShowsTheModulesMessage()
        Dim browser As Browser = Browser.SignedIn()
        Dim transferID As Integer = NewApprovedTransfer()
        ' Saving issues the first receive document, so the transfer now has a receive document
        ' that is not cancelled.
        browser.NewDocument(transferID).PostBack("btnSave")
        ' Asking by hand for a second document from the same transfer is refused with the module's
        ' message.
        browser.Page("Action=4&DocumentID=" & transferID & "&DocumentShopID=1&DocumentStatus=2&InvID=2&RefDocumentShopID=1")
        Assert.Matches("Transfer document TRT\d+ is already received by another document", browser.Text("msgResponse"))
        ' The pick list no longer offers that transfer's number as a link, because its query
        ' leaves out transfers that are already received.
        Assert.DoesNotContain(">" & Scalar("SELECT DocumentNumber FROM document WHERE DocumentID=@p0", transferID) & "<",
                              browser.Open(browser.PostBack("btnCreateDocument").WindowOpened).Html)
    End Sub

    <Fact>
    Public Sub SearchDocument_FindsAndReopensIt()
        Dim browser As Browser = Browser.SignedIn().NewIssuedDocument()
        Dim number As String = browser.Text("lbDocumentNumber")
        ' An empty query opens the page with only the staff's parameters.
        browser.Page("")
        ' The search window lists this inventory's documents; the link whose text is the document
        ' number reopens that document at Action=2.
        browser.Open(browser.PostBack("btnSeachDocument").WindowOpened)
        browser.Open(browser.Link(number))
        Assert.Contains("Action=2&", browser.Url)
        Assert.Equal({number, "Issued"}, {browser.Text("lbDocumentNumber"), browser.Text("lbDocumentStatus")})
        Assert.Equal(2, browser.Lines().Length)
        ' The two lines give 749.00 + 280.00 = 1,029.00.
        Assert.Equal("1,029.00", browser.Text("lbGrandTotal"))
        ' The creator line names the signed-in staff member, and an updater line follows it.
        Assert.Matches("Created by: </span><span>Somchai  Manager.*Updated by: ", browser.Html)
    End Sub

    <Fact>
    Public Sub Save_StoresDateInvoiceAndNoteAndIssuesTheDraft()
        Dim yesterday As Date = Today.AddDays(-1)
        Dim browser As Browser = Browser.SignedIn().NewDocument(NewApprovedTransfer())
        ' 31 February is refused on save, with the date written unpadded as day/month/year, and
        ' the document stays a draft.
        Assert.Equal("The date 31/2/" & Today.Year & " does not exist", browser.PostBack("btnSave", "RdoDocs_DdlDay", 31, "RdoDocs_DdlMonth", 2).Text("msgResponse"))
        Assert.Equal("Draft", browser.Text("lbDocumentStatus"))
        ' Saving yesterday's date together with an invoice and a note issues the draft, and the
        ' page shows the stored values again.
        browser.PostBack("btnSave",
            "RdoDocs_DdlDay", yesterday.Day, "RdoDocs_DdlMonth", yesterday.Month, "RdoDocs_DdlYear", yesterday.Year, "txtInvoice", "INV-1", "txtNote", "by truck")
        Assert.Equal("Issued", browser.Text("lbDocumentStatus"))
        Assert.Equal({"INV-1", "by truck"}, {browser.Value("txtInvoice"), browser.Value("txtNote")})
        ' The three date lists reselect the stored day, month and year.
        Assert.Equal({yesterday.Day.ToString(), yesterday.Month.ToString(), yesterday.Year.ToString()}, {"RdoDocs_DdlDay", "RdoDocs_DdlMonth", "RdoDocs_DdlYear"}.Select(Function(name) browser.Selected(name)))
    End Sub

    <Fact>
    Public Sub Approve_MakesItApprovedAndReadOnlyWithItsApprover()
        Dim browser As Browser = Browser.SignedIn().NewIssuedDocument()
        browser.PostBack("btnAppove")
        Assert.Equal("Approved", browser.Text("lbDocumentStatus"))
        Assert.Contains("Approve by: </span><span>Somchai  Manager", browser.Html)
        ' Once a document is approved, Save, Approve and Cancel are all disabled, the edit row is
        ' hidden and no line offers an edit link (no ModeEdit in the page).
        Assert.True(browser.IsDisabled("btnSave") And browser.IsDisabled("btnAppove") And browser.IsDisabled("btnCancelDocment"))
        Assert.Contains("id=""trEdit"" style=""display:none;""", browser.Html)
        Assert.DoesNotContain("ModeEdit", browser.Html)
    End Sub

    <Fact>
    Public Sub Approve_RefusedForADateAfterTodayOrNoLines()
        Dim tomorrow As Date = Today.AddDays(1)
        Dim browser As Browser = Browser.SignedIn().NewDocument(NewApprovedTransfer())
        ' Tomorrow's date can be saved but is refused on approval, and the refusal comes back as a
        ' script alert.
        browser.PostBack("btnSave", "RdoDocs_DdlDay", tomorrow.Day, "RdoDocs_DdlMonth", tomorrow.Month, "RdoDocs_DdlYear", tomorrow.Year).PostBack("btnAppove")
        Assert.Equal({"The document date " & tomorrow.ToString("dd/MM/yyyy") & " is after today: it cannot be approved yet"}, browser.Alerts)

        ' A transfer with status 2 and no lines gives an empty document; approving it is refused,
        ' and it stays issued.
        browser.NewDocument(NewTransfer(2)).PostBack("btnSave").PostBack("btnAppove")
        Assert.Equal({"Add a material before approving the document."}, browser.Alerts)
        Assert.Equal("Issued", browser.Text("lbDocumentStatus"))
    End Sub

    <Fact>
    Public Sub ApproveAndCancel_FollowTheStaffRolesRights()
        Dim issued As Browser = Browser.SignedIn().NewIssuedDocument()
        ' Staff 1, with role 1, may both approve and cancel.
        Assert.False(issued.IsDisabled("btnAppove") Or issued.IsDisabled("btnCancelDocment"))
        ' Staff 2 opens the same document with role 2, and both buttons are disabled for that
        ' role.
        Dim clerk As Browser = Browser.SignedIn(2).Page("Action=2&DocumentID=" & issued.QueryValue("DocumentID") & "&DocumentShopID=2", 2)
        Assert.True(clerk.IsDisabled("btnAppove") And clerk.IsDisabled("btnCancelDocment"))
    End Sub

    <Fact>
    Public Sub Cancel_VoidsTheDocumentAndGoesHome()
        Dim browser As Browser = Browser.SignedIn().NewIssuedDocument()
        Dim documentID As Integer = browser.QueryValue("DocumentID")
        ' Cancelling leads back to the home page.
        browser.PostBack("btnCancelDocment")
        Assert.StartsWith(Browser.Site & "default.aspx?", browser.Url)
        ' Reopened, a cancelled document shows its status as a dash, and the page names who
        ' cancelled it.
        Assert.Equal("-", browser.Page("Action=2&DocumentID=" & documentID & "&DocumentShopID=2").Text("lbDocumentStatus"))
        Assert.Contains("Cancel by: </span><span>Somchai  Manager", browser.Html)
    End Sub

    <Fact>
    Public Sub Print_ShowsTheDocumentInTheReportPage()
        Dim browser As Browser = Browser.SignedIn().NewIssuedDocument()
        Dim number As String = browser.Text("lbDocumentNumber")
        ' Print opens the report in a new window; the window's address is read from the page
        ' script and then loaded.
        Dim report As String = browser.Open(browser.PostBack("btnPrint").WindowOpened).Html
        Assert.Contains("<td>" & number & "</td>", report)
        ' The coffee line as printed, with the same 749.00 total worked out above.
        Assert.Contains("<td>Coffee beans</td><td>2.00</td><td>Kg</td><td>350.00</td><td>0.00</td><td>V</td><td>749.00</td>", report)
        Assert.Contains("<td>Grand total</td><td>1,029.00</td>", report)
    End Sub

    ' The rules they rest on, through the module as the page calls it.

    <Fact>
    Public Sub NewDocumentFromTransfer_RefusesANotApprovedOrReceivedTransferUntilItsDocumentIsCancelled()
        Using objCnn As MySqlConnection = Connection()
            Dim objInv = NewModule(objCnn)
            Dim docData As New Document_Data, resultText As String = ""
            Dim issuedTransfer As Integer = NewTransfer(1, New Decimal() {2, 3, 1, 28})
            ' A transfer stored with status 1 is refused, with a message ending in "is not
            ' approved".
            Assert.False(objInv.NewRODocumentFromTransfer(25, issuedTransfer, 1, 1, 2, 1, docData, resultText))
            Assert.EndsWith("is not approved: it cannot be received", resultText)

            Dim transfer As Integer = NewApprovedTransfer()
            ' The approved transfer gives a draft that runs from inventory 1 to inventory 2 and
            ' has both transfer lines.
            Assert.True(objInv.NewRODocumentFromTransfer(25, transfer, 1, 2, 2, 1, docData, resultText))
            Assert.Equal({DocumentStatusType.Draf, 2, 1, 2}, {docData.DocumentStatus, docData.DocumentToInventoryID, docData.DocumentFromInventoryID, docData.DocDetailList.Count})
            ' Holds the first draft so that it can be cancelled further down.
            Dim received As Document_Data = docData
            ' A draft already counts as receiving the transfer, so a second document is refused.
            Assert.False(objInv.NewRODocumentFromTransfer(25, transfer, 1, 2, 2, 1, docData, resultText))
            Assert.EndsWith("is already received by another document", resultText)
            ' Cancelling the draft frees the transfer, and a new document can be made from it
            ' again.
            Assert.True(objInv.CancelDocument(received, resultText))
            Assert.True(objInv.NewRODocumentFromTransfer(25, transfer, 1, 2, 2, 1, docData, resultText))
        End Using
    End Sub

    <Fact>
    Public Sub StatusMoves_DraftToIssuedToApproved_AndNoneBack()
        Using objCnn As MySqlConnection = Connection()
            Dim objInv = NewModule(objCnn)
            Dim docData As New Document_Data, resultText As String = "", found As Boolean
            objInv.NewRODocumentFromTransfer(25, NewApprovedTransfer(), 1, 2, 2, 1, docData, resultText)
            ' A draft cannot be approved; it must first be saved, which makes it issued.
            Assert.False(objInv.ApproveROFromTransferDocumentData(docData, Today, resultText))
            Assert.Equal("Only an issued document can be approved", resultText)
            Assert.True(objInv.SaveROFromTransferDocumentDataIntoDB(docData, Today, "", "", resultText))
            Assert.Equal(DocumentStatusType.Issued, docData.DocumentStatus)
            Assert.True(objInv.ApproveROFromTransferDocumentData(docData, Today, resultText))
            ' ApproveDocStaffID records staff 1, the staff member the module was made for.
            Assert.Equal({DocumentStatusType.Approved, 1}, {docData.DocumentStatus, docData.ApproveDocStaffID})
            Dim approved As Document_Data = docData
            ' An approved document can be neither saved again nor cancelled.
            Assert.False(objInv.SaveROFromTransferDocumentDataIntoDB(approved, Today, "", "", resultText))
            Assert.False(objInv.CancelDocument(approved, resultText))
            Assert.Equal("Only a draft or issued document can be cancelled", resultText)
            ' The staff's working-document search no longer returns the approved document.
            Assert.True(objInv.SearchWorkingDocumentForThisStaff(1, 25, found, docData, resultText))
            Assert.NotEqual(approved.DocumentID, docData.DocumentID)
        End Using
    End Sub

    <Fact>
    Public Sub ApproveDate_IsTheDocumentsDateUnlessAfterToday()
        Using objCnn As MySqlConnection = Connection()
            Dim objInv = NewModule(objCnn)
            Dim approveDate As Date, resultText As String = ""
            ' A date three days back is accepted and becomes the approval date unchanged;
            ' tomorrow's date is refused.
            Assert.True(objInv.Document_CheckValidDateForApproveDocument(New Document_Data With {.DocumentDate = Today.AddDays(-3)}, approveDate, resultText))
            Assert.Equal(Today.AddDays(-3), approveDate)
            Assert.False(objInv.Document_CheckValidDateForApproveDocument(New Document_Data With {.DocumentDate = Today.AddDays(1)}, approveDate, resultText))
        End Using
    End Sub
End Class
