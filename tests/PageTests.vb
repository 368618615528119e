' Opening the page.
Public Class PageTests

    <Fact>
    Public Sub NotSignedInAParameterMissingOrAnotherStaffsID_RedirectsToLogout()
        ' Every parameter the receive page needs, for staff 1 with role 1 in inventory 2.
        Dim query As String = "LangID=2&StaffID=1&StaffRoleID=1&DocumentTypeID=25&TranferDocumentTypeID=3&InvenID=2"
        ' Redirects are not followed, so Url holds the redirect target itself; a browser that is
        ' not signed in is sent to logout.
        Assert.EndsWith("/logout.aspx", New Browser().Open("ReceiveFromTransferWithCostDocument.aspx?" & query, False).Url)
        Dim browser As Browser = Browser.SignedIn()
        ' Each listed parameter is tried once missing (renamed to x) and once not numeric (an "a"
        ' added after the equals sign).
        For Each name As String In {"LangID", "StaffID", "StaffRoleID", "DocumentTypeID", "TranferDocumentTypeID"}
            Assert.EndsWith("/logout.aspx", browser.Open("ReceiveFromTransferWithCostDocument.aspx?" & query.Replace(name & "=", "x="), False).Url)
            Assert.EndsWith("/logout.aspx", browser.Open("ReceiveFromTransferWithCostDocument.aspx?" & query.Replace(name & "=", name & "=a"), False).Url)
        Next
        ' A signed-in staff member asking with another staff member's ID is sent to logout as
        ' well.
        Assert.EndsWith("/logout.aspx", browser.Open("ReceiveFromTransferWithCostDocument.aspx?" & query.Replace("StaffID=1", "StaffID=2"), False).Url)
        Assert.Contains("Receive from transfer with cost", browser.Open("ReceiveFromTransferWithCostDocument.aspx?" & query).Html)
    End Sub

    <Fact>
    Public Sub SignedIn_ShowsTheLanguageTextsTodayAndTheEmptyState()
        ' Staff 2 makes no documents in the tests: the empty state.
        Dim thai As Browser = Browser.SignedIn(2, 1).Open("ReceiveFromTransferWithCostDocument.aspx?LangID=1&StaffID=2&StaffRoleID=2" & Browser.Params)
        ' LangID=1 gives the Thai texts, and today's month is preselected under its Thai name.
        Assert.Equal("สร้างเอกสาร", thai.Text("btnCreateDocument"))
        Assert.Equal("รวมทั้งสิ้น", thai.Text("lf5"))
        Dim thaiMonths() As String = {"มกราคม", "กุมภาพันธ์", "มีนาคม", "เมษายน", "พฤษภาคม", "มิถุนายน", "กรกฎาคม", "สิงหาคม", "กันยายน", "ตุลาคม", "พฤศจิกายน", "ธันวาคม"}
        ' Month option values are the numbers 1 to 12.
        Assert.Contains("<option selected=""selected"" value=""" & Now.Month & """>" & thaiMonths(Now.Month - 1) & "</option>", thai.Html)
        Dim english As Browser = Browser.SignedIn(2).Page("", 2)
        Assert.Equal({"Create document", "Search document", "Save", "Approve", "Cancel document", "Print"},
                     {"btnCreateDocument", "btnSeachDocument", "btnSave", "btnAppove", "btnCancelDocment", "btnPrint"}.Select(Function(id) english.Text(id)))
        Assert.Equal({"Status", "Document no.", "Ref. no.", "No.", "Amount", "Unit", "Total", "Sub total", "Grand total"},
                     {"lb1", "lb2", "lb5", "lh1", "lh5", "lh4", "lh8", "lf1", "lf5"}.Select(Function(id) english.Text(id)))
        ' The date lists start at today.
        Assert.Equal({Now.Day.ToString(), Now.Month.ToString(), Now.Year.ToString()}, {"RdoDocs_DdlDay", "RdoDocs_DdlMonth", "RdoDocs_DdlYear"}.Select(Function(name) english.Selected(name)))
        ' With no working document, the status shows a dash, Create document opens the transfer
        ' pick list at Action=7, and Save is disabled.
        Assert.Equal("-", english.Text("lbDocumentStatus"))
        Assert.StartsWith("SearchTranferOrRequestDocument.aspx?Action=7&", english.WindowOpened)
        Assert.True(english.IsDisabled("btnSave"))
    End Sub

    <Fact>
    Public Sub TheStaffsWorkingDocument_IssuedIsShownDraftIsCancelled()
        Dim browser As Browser = Browser.SignedIn()
        Dim draft As Browser = browser.NewDocument(NewApprovedTransfer())
        Dim draftID As Integer = draft.QueryValue("DocumentID")
        ' Opening the page with no document cancels the staff's draft, setting its status to -1,
        ' and shows no document.
        Assert.Equal("-", browser.Page("").Text("lbDocumentStatus"))
        Assert.Equal(-1, Scalar("SELECT DocumentStatus FROM document WHERE DocumentID=@p0", draftID))

        Dim issued As Browser = browser.NewIssuedDocument()
        Dim number As String = issued.Text("lbDocumentNumber")
        browser.Page("")
        ' An issued document stays the staff's working document and is reopened as it is.
        Assert.Equal("Issued", browser.Text("lbDocumentStatus"))
        Assert.Equal(number, browser.Text("lbDocumentNumber"))
    End Sub
End Class
