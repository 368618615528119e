Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Drawing.Color
Imports POSMySQL.POSControl
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports POSInventoryPOROModule
Imports pRoMiSeLanguage
Imports ClsWebInventory
Imports System.Globalization

Partial Public Class Inventory_ReceiveFromTransferWithCostDocument
    Inherits System.Web.UI.Page


#Region "Class Member Declarations"
    ''' <summary>
    ''' objDB supplies the connection through EstablishConnection in Page_Load. objCnn is that
    ''' connection. Every database call on the page shares it, and Page_Unload closes it at the end
    ''' of each request.
    ''' </summary>
    Private objDB As New CDBUtil
    Private objCnn As New MySqlConnection
    ''' <summary>
    ''' Holds the document this request is working on. LoadNewDocument, CreateNewDocument and
    ''' CheckDocument fill it, and ShowReport and DisableButton render from it. It is rebuilt on
    ''' every request. Only hdfDocumentID and hdfDocumentShopID, or the query string, carry the
    ''' document's identity to the next postback.
    ''' </summary>
    Private docData As POSInventoryPOROModule.Document_Data
    Private xUtilsFunc As New UtilityFunction
    ''' <summary>
    ''' FormatParam fills this in Page_Load with the MaterialQtyFormat and CurrencyFormat patterns.
    ''' Every quantity and money value the page displays is formatted with them.
    ''' </summary>
    Private formatObject As New FormatClass
    ''' <summary>
    ''' A decimal zero used to format blank amounts and discounts, and in UnitName as the floor a
    ''' default price must exceed.
    ''' </summary>
    Private Zero As Decimal = 0
    ''' <summary>
    ''' Built in Page_Load once staff, inventory and language are known. Every document, material
    ''' and permission operation on this page goes through it, so it must exist before any render or
    ''' button handler runs.
    ''' </summary>
    Private objInv As POSInventoryPOROModule.POSInventoryPOROModule
    ''' <summary>
    ''' Set to en-US in Page_Load and passed to every ToString call. Displayed numbers therefore use
    ''' en-US separators whatever the server culture is.
    ''' </summary>
    Dim InvC As CultureInfo
    ''' <summary>
    ''' Overwritten from the InvenID query value in Page_Load before objInv is built. The initial
    ''' value only stands until then.
    ''' </summary>
    Private InvId As Integer = 1 'per Head Office
    ''' <summary>
    ''' langID, staffID and staffRoleID are replaced from the query string in Page_Load. A request
    ''' missing any of them is redirected to logout before these defaults can be used.
    ''' </summary>
    Private langID As Integer = 1
    Private staffID As Integer = 2
    Private staffRoleID As Integer = 2
    ''' <summary>
    ''' Scratch list that SetLanguage refills for each text group and then reads by position.
    ''' </summary>
    Private ListLangData As New List(Of Language_Data)
    ''' <summary>
    ''' Query-string tail holding language, staff, role, document types and inventory. It is
    ''' appended to every self-link, redirect and popup URL so the next request passes the parameter
    ''' checks in Page_Load.
    ''' </summary>
    Private pms_url As String = ""
    ''' <summary>
    ''' The five message fields are filled from language group 5 in SetLanguage. DisableButton
    ''' embeds the first four in onclick confirm prompts. btnAppove shows msgCheckMaterial when the
    ''' document has no lines.
    ''' </summary>
    Private msgSave As String = ""
    Private msgApprove As String = ""
    Private msgCancel As String = ""
    Private msgDelete As String = ""
    Private msgCheckMaterial As String = ""
    ''' <summary>
    ''' Replaced from the query string in Page_Load. It is passed to
    ''' ClearCurrentStaffAccessDocument, ListInventoryName, NewRODocumentFromTransfer and
    ''' SearchWorkingDocumentForThisStaff, so it picks which kind of document every lookup targets.
    ''' </summary>
    Private DocumentTypeID As Integer = 25
    ''' <summary>
    ''' Replaced from the query string in Page_Load. In this page it is only carried forward inside
    ''' pms_url.
    ''' </summary>
    Private TranferDocumentTypeID As Integer = 3
    ''' <summary>
    ''' Tells ShowReport, SetMaterialInControl and UnitName which entry field caused the refresh.
    ''' Focus then moves to the next field: Amount to price, Price to discount, Discount to the
    ''' discount-type list, isDiscount to VAT, VAT to the save button, Unit to discount. Initail
    ''' means a plain first render with no line-specific focus.
    ''' </summary>
    Public Enum FocusControl
        Initail = -1
        Code = 0
        Amount = 1
        Price = 2
        Unit = 3
        Discount = 4
        isDiscount = 5
        VAT = 6
    End Enum
#End Region

#Region "Class General Function"
    ''' <summary>
    ''' Checks authentication and every required query parameter, then builds the module objects,
    ''' loads texts and number formats. On the first request only, it dispatches on Action: 1 opens
    ''' or resumes a document, 2 views one, 3 edits one line, 4 creates one from a transfer. Each
    ''' failed load falls back to CheckDocument so the staff's working document is still shown.
    ''' Postbacks skip the dispatch and leave the work to the event handlers.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If User.Identity.IsAuthenticated Then
            ' Registers the click-once behaviour on btnSaveMaterial so the button cannot be
            ' pressed twice while its postback is running.
            Documents.ClickOnceButton(Page, btnSaveMaterial)
            ' Opens the shared connection. It must come before any Shops, objInv or Staffs call
            ' below, and Page_Unload closes it.
            objCnn = objDB.EstablishConnection

            ' Each of the five parameter checks follows the same rule: missing or non-numeric
            ' sends the user to logout and stops the load.
            If Not Request.QueryString("LangID") Is Nothing And IsNumeric(Request.QueryString("LangID")) Then
                langID = Request.QueryString("LangID")
            Else
                Response.Redirect("../logout.aspx")
                Exit Sub
            End If

            ' StaffID must also equal the authenticated user's name. A request cannot act as
            ' another staff ID than the signed-in one.
            If Not Request.QueryString("StaffID") Is Nothing And IsNumeric(Request.QueryString("StaffID")) And Request.QueryString("StaffID") = User.Identity.Name Then
                staffID = Request.QueryString("StaffID")
            Else
                Response.Redirect("../logout.aspx")
                Exit Sub
            End If

            If Not Request.QueryString("StaffRoleID") Is Nothing And IsNumeric(Request.QueryString("StaffRoleID")) Then
                staffRoleID = Request.QueryString("StaffRoleID")
            Else
                Response.Redirect("../logout.aspx")
                Exit Sub
            End If

            If Not Request.QueryString("DocumentTypeID") Is Nothing And IsNumeric(Request.QueryString("DocumentTypeID")) Then
                DocumentTypeID = Request.QueryString("DocumentTypeID")
            Else
                Response.Redirect("../logout.aspx")
                Exit Sub
            End If

            If Not Request.QueryString("TranferDocumentTypeID") Is Nothing And IsNumeric(Request.QueryString("TranferDocumentTypeID")) Then
                TranferDocumentTypeID = Request.QueryString("TranferDocumentTypeID")
            Else
                Response.Redirect("../logout.aspx")
                Exit Sub
            End If

            ' InvenID is copied into the tail as received. It is not part of the numeric checks
            ' above.
            pms_url = "&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID _
                        & "&DocumentTypeID=" & DocumentTypeID _
                    & "&TranferDocumentTypeID=" & TranferDocumentTypeID & "&InvenID=" & Request.QueryString("InvenID")

            Dim msgAlert As String = ""
            Dim listInv As New List(Of Shop_Data)
            ' Called with the role before the inventory ID is read. Any message it writes to
            ' msgAlert carries into the Action branches below.
            Shops.InventoryDefault(objDB, objCnn, staffRoleID, listInv, msgAlert)
            ' A missing InvenID converts to 0 under Visual Basic string-to-integer rules.
            ' Non-numeric text raises a conversion error here.
            InvId = Request.QueryString("InvenID")
            docData = New Document_Data
            ' Runs on every request, postbacks included, before objInv is built.
            Shops.ClearCurrentStaffAccessDocument(objDB, objCnn, 0, DocumentTypeID)
            ' objInv must be built here, ahead of SetLanguage, FormatParam and any render, because
            ' ShopInfo, DisableButton and ShowReport all call into it.
            objInv = New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, staffID, InvId, langID)
            SetLanguage()
            ' Must run before ShowReport, because the format strings it sets are used for every
            ' number on the page.
            xUtilsFunc.FormatParam(formatObject, langID, objCnn)
            InvC = New CultureInfo("en-US", True)
            ' First request only. The date lists are filled with all values and set to today, and
            ' later ShowReport may narrow them to the document's own date. Postbacks keep the
            ' posted selections.
            If Not Page.IsPostBack Then
                Call ShowYear(0)
                Me.RdoDocs_DdlYear.SelectedValue = Now.Year
                Call ShowMonth(0)
                Me.RdoDocs_DdlMonth.SelectedValue = Now.Month
                Call ShowDay(0)
                Me.RdoDocs_DdlDay.SelectedValue = Now.Day

                If Not Request.QueryString("Action") Is Nothing Then
                    If IsNumeric(Request.QueryString("Action")) Then
                        ' Action=1 with a positive DocumentID loads that document, also passing
                        ' the OldDocument pair. With no positive ID, or if loading fails, the
                        ' staff's working document is looked up instead.
                        If Request.QueryString("Action") = 1 Then
                            ' A missing DocumentID compares as 0 here, so it takes the
                            ' working-document path.
                            If Request.QueryString("DocumentID") > 0 Then
                                If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), msgAlert) Then
                                    'initail data
                                    Call DisableButton(docData)
                                    Call ShowReport(docData, FocusControl.Initail)
                                Else
                                    'CheckDocumentWithNoDetail
                                    Dim foundDocument As Boolean
                                    Call CheckDocument(staffID, msgAlert, foundDocument, docData)
                                    Call DisableButton(docData)
                                    Call ShowReport(docData, FocusControl.Initail)
                                End If
                            Else
                                Dim foundDocument As Boolean
                                Call CheckDocument(staffID, msgAlert, foundDocument, docData)
                                Call DisableButton(docData)
                                Call ShowReport(docData, FocusControl.Initail)
                            End If

                        ElseIf Request.QueryString("Action") = 2 Then
                            'ViewDocument
                            If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), msgAlert) Then
                                Call DisableButton(docData)
                                Call ShowReport(docData, FocusControl.Initail)
                                If Not Request.QueryString("ModeEdit") Is Nothing Then

                                Else
                                    Me.txtCode.Focus()
                                End If
                            Else
                                Me.msgResponse.Text = msgAlert
                                Dim foundDocument As Boolean
                                Call CheckDocument(staffID, msgAlert, foundDocument, docData)
                                Call DisableButton(docData)
                                Call ShowReport(docData, FocusControl.Initail)
                            End If

                        ElseIf Request.QueryString("Action") = 3 Then
                            'ModeEdit
                            If Not Request.QueryString("ModeEdit") Is Nothing Then
                                If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), 0, 0, msgAlert) Then
                                    Call DisableButton(docData)
                                    Call ShowReport(docData, FocusControl.Initail)
                                Else
                                    Me.msgResponse.Text = msgAlert
                                    Dim foundDocument As Boolean
                                    Call CheckDocument(staffID, msgAlert, foundDocument, docData)
                                    Call DisableButton(docData)
                                    Call ShowReport(docData, FocusControl.Initail)
                                End If
                            End If
                        ElseIf Request.QueryString("Action") = 4 Then
                            'CreateBillDocumentorCN Document
                            If CreateNewDocument(Request.QueryString("DocumentID"), Request.QueryString("DocumentShopID"), Request.QueryString("DocumentStatus"), Request.QueryString("InvID"), Request.QueryString("RefDocumentShopID"), msgAlert) Then
                                Response.Redirect("ReceiveFromTransferWithCostDocument.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                            Else
                                Me.msgResponse.Text = msgAlert
                                Dim foundDocument As Boolean
                                Call CheckDocument(staffID, msgAlert, foundDocument, docData)
                                Call DisableButton(docData)
                                Call ShowReport(docData, FocusControl.Initail)
                            End If
                        End If
                    End If
                Else
                    ' No Action at all: show whatever working document the staff has.
                    Dim foundDocument As Boolean
                    Call CheckDocument(staffID, msgAlert, foundDocument, docData)
                    Call DisableButton(docData)
                    Call ShowReport(docData, FocusControl.Initail)
                End If

            End If
        Else
            ' Unauthenticated requests never reach any document code.
            Response.Redirect("../logout.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Reads labels and messages from Resources\Language02.xml through ListLangInfo. Screen 10007
    ''' supplies groups 1, 2, 3 and 5, and screen 10003 supplies group 4, each read by list
    ''' position, so the XML order must match the indexes used here. Any exception, such as a
    ''' missing file or a group shorter than an index, is swallowed. Every assignment after the
    ''' failing one is then skipped, leaving markup defaults and empty confirm messages.
    ''' </summary>
    Sub SetLanguage()
        Try
            Dim xPath As String
            Dim LangFile As String = "Language02.xml"
            xPath = Request.PhysicalApplicationPath
            xPath &= "\Resources\"
            xPath &= LangFile

            ' Group 1 holds the nine button captions at positions 0 to 8.
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10007, 1, -1, langID, xPath)
            Me.btnCreateDocument.InnerText = ListLangData(0).Lang
            Me.btnSeachDocument.InnerText = ListLangData(1).Lang
            Me.btnSave.InnerText = ListLangData(2).Lang
            Me.btnAppove.InnerText = ListLangData(3).Lang
            Me.btnCancelDocment.InnerText = ListLangData(4).Lang
            Me.btnPrint.InnerText = ListLangData(5).Lang
            Me.btnSaveMaterial.InnerText = ListLangData(6).Lang
            Me.btnCancelMaterial.InnerText = ListLangData(7).Lang
            Me.btnDelete.InnerText = ListLangData(8).Lang

            ' Group 2 holds header labels. Positions 2 and 7 are not read, and lb3 gets a fixed
            ' literal instead.
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10007, 2, -1, langID, xPath)
            'Document information
            Me.lb1.Text = ListLangData(0).Lang
            Me.lb2.Text = ListLangData(1).Lang
            ' Set to a fixed literal, so this label does not follow langID.
            Me.lb3.Text = "ถึงคลัง"
            Me.lb4.Text = ListLangData(3).Lang
            Me.lb5.Text = ListLangData(4).Lang
            Me.lb6.Text = ListLangData(5).Lang
            Me.lb7.Text = ListLangData(6).Lang
            Me.lt.Text = ListLangData(8).Lang

            ' Group 3 holds the detail column headings. Positions 3 to 5 are not read.
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10007, 3, -1, langID, xPath)
            Me.lh1.Text = ListLangData(0).Lang
            Me.lh2.Text = ListLangData(1).Lang
            Me.lh3.Text = ListLangData(2).Lang
            Me.lh4.Text = ListLangData(6).Lang
            Me.lh5.Text = ListLangData(7).Lang
            Me.lh6.Text = ListLangData(8).Lang
            Me.lh7.Text = ListLangData(9).Lang
            Me.lh8.Text = ListLangData(10).Lang

            ' These strings end up inside single-quoted confirm() and alert() calls built by
            ' DisableButton and btnAppove.
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10007, 5, -1, langID, xPath)
            msgSave = ListLangData(0).Lang
            msgApprove = ListLangData(1).Lang
            msgCancel = ListLangData(2).Lang
            msgDelete = ListLangData(3).Lang
            msgCheckMaterial = ListLangData(4).Lang

            ' Footer labels come from screen 10003, not 10007.
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10003, 4, -1, langID, xPath)
            Me.lf1.Text = ListLangData(0).Lang
            Me.lf2.Text = ListLangData(1).Lang
            Me.lf3.Text = ListLangData(2).Lang
            Me.lf4.Text = ListLangData(3).Lang
            Me.lf5.Text = ListLangData(4).Lang

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Renders the whole document: the status text, date lists, inventory names, buttons per
    ''' Action, the detail table and totals, and the footer with the staff who created, updated,
    ''' approved or cancelled it. The table is split across two literals, tr1 and tr2, around any
    ''' line chosen for editing. That line's values go into the edit row instead, and its total is
    ''' recalculated. Without a chosen line, a material just picked from the search popup is loaded
    ''' into the edit row.
    ''' </summary>
    Sub ShowReport(ByVal objDocData As Document_Data, ByVal actionBy As Inventory_ReceiveFromTransferWithCostDocument.FocusControl)
        Dim newRow As Integer = 0
        Dim SelDocDetailID As Integer = 0
        Dim tmpSpan As String = ""
        Dim isDiscountPercent As Boolean = False
        Dim findSelectedMaterial As Boolean = False

        Dim tmpMaterialCode As String = ""
        Dim tmpVatType As Integer = 0
        Dim canModifyOnlyPrice As Integer = 0

        Dim tmpMaterialUnitID As Integer = 0
        Dim tmpMaterialAmount As Decimal = 0
        Dim tmpDiscount As Decimal = 0
        Dim tmpMaterialPrice As Decimal = 0
        Dim tmpMaterialNetPrice As Decimal = 0

        Dim selRowEdit As Integer = 0

        ' Value 2 in ddlDiscount means the discount is a percentage, and 1 means an amount. The
        ' flag is later passed to CalculateMaterialTotalPrice.
        If Me.ddlDiscount.SelectedValue = 2 Then
            isDiscountPercent = True
        End If

        'Show Header
        If objDocData.DocumentStatus = DocumentStatusType.Void Then 'Document Lost
            Me.lbDocumentStatus.Text = "-"

        Else
            Dim sourceStatus As List(Of ListItem_Data)

            ' Status text comes from Documents.Status by matching Value. If nothing matches, the
            ' label keeps its previous text.
            sourceStatus = Documents.Status(langID)
            If sourceStatus.Count > 0 Then
                For ndx As Integer = 0 To sourceStatus.Count - 1
                    If sourceStatus(ndx).Value = objDocData.DocumentStatus Then
                        Me.lbDocumentStatus.Text = sourceStatus(ndx).Text
                        Exit For
                    End If
                Next
            End If
        End If

        ' Past Draft, ShowYear, ShowMonth and ShowDay leave only the document's own year, month
        ' and day in the lists, so the date can no longer be changed. Drafts keep the full lists.
        ' Both branches fill the two inventory names through ShopInfo.
        If objDocData.DocumentStatus > DocumentStatusType.Draf Then ' Document_Status
            Call ShowYear(objDocData.DocumentDate.Year)
            Call ShowMonth(objDocData.DocumentDate.Month)
            Call ShowDay(objDocData.DocumentDate.Day)
            'Inventory
            Me.txtInv.Text = ShopInfo(objDocData.DocumentToInventoryID)
            Me.txtFromInv.Text = ShopInfo(objDocData.DocumentFromInventoryID)


        Else
            Me.txtInv.Text = ShopInfo(objDocData.DocumentToInventoryID)
            Me.txtFromInv.Text = ShopInfo(objDocData.DocumentFromInventoryID)
        End If

        Me.lbDocumentName.Text = objDocData.DocumentTypeName
        Me.lbDocumentNumber.Text = objDocData.DocumentNumber

        ' An unset DocumentDate equals Nothing, that is Date.MinValue, so the lists fall back to
        ' today. Otherwise the stored date is selected, and it must be present in the lists filled
        ' above.
        If objDocData.DocumentDate = Nothing Then
            Me.RdoDocs_DdlDay.SelectedValue = Now.Day
            Me.RdoDocs_DdlMonth.SelectedValue = Now.Month
            Me.RdoDocs_DdlYear.SelectedValue = Now.Year
        Else
            Me.RdoDocs_DdlDay.SelectedValue = objDocData.DocumentDate.Day
            Me.RdoDocs_DdlMonth.SelectedValue = objDocData.DocumentDate.Month
            Me.RdoDocs_DdlYear.SelectedValue = objDocData.DocumentDate.Year
        End If

        Me.lbDocumentRef.Text = objDocData.DocumentRefNumber

        ' The reference number is shown twice: read-only in lbDocumentRef and editable in
        ' txtInvoice, which btnSave sends back as invoiceNo.
        Me.txtInvoice.Text = objDocData.DocumentRefNumber
        Me.txtNote.Text = objDocData.DocumentNote


        ' Edit mode (Action=3) swaps Delete for a cancel-edit button. View and create modes show
        ' Delete and hide cancel-edit.
        If Not Request.QueryString("Action") Is Nothing Then

            If Request.QueryString("Action") = 2 Then
                'ViewDocument
                Me.btnSaveMaterial.Visible = True
                Me.btnDelete.Visible = True
                Me.btnCancelMaterial.Visible = False

            ElseIf Request.QueryString("Action") = 3 Then
                'ModeEdit
                Me.btnSaveMaterial.Visible = True
                Me.btnDelete.Visible = False
                Me.btnCancelMaterial.Visible = True

            Else

                'CreateBillDocumentorCN Document
                Me.btnSaveMaterial.Visible = True
                Me.btnDelete.Visible = True
                Me.btnCancelMaterial.Visible = False
            End If

        End If

        ' canModifyOnlyPrice holds the document type's CanEditDocDetailOnlyAmount as an integer.
        ' Comparing it with False below means "zero". When it is non-zero, the line-edit links and
        ' the edit row are hidden.
        If objDocData.DocumentStatus >= DocumentStatusType.Draf Then
            canModifyOnlyPrice = objDocData.DocumentTypeProperty.CanEditDocDetailOnlyAmount
        End If

        'Show Detail
        Me.chk.InnerHtml = " <input type=""checkbox"" id=""chks_11"" type=""checkbox"" class=""chks_11"">"

        Dim objRowList As New System.Text.StringBuilder
        Dim objNewRowList As New System.Text.StringBuilder
        Dim objfoot As New System.Text.StringBuilder

        ' Delete is disabled when the document has no lines, since there is nothing to select.
        If objDocData.DocDetailList.Count > 0 Then
            Me.btnDelete.Disabled = False
        Else
            Me.btnDelete.Disabled = True
        End If

        ' Picks the line to edit. A fresh return from the material search with Initail uses -1, so
        ' no line is taken and the picked material fills the edit row. Otherwise ModeEdit supplies
        ' DocDetailID from the query string. Without either, it stays 0.
        If objDocData.DocDetailList.Count > 0 Then
            If Not Request.QueryString("selMaterial") Is Nothing Then
                Select Case actionBy
                    Case FocusControl.Initail
                        SelDocDetailID = -1
                    Case Else
                        If Not Request.QueryString("ModeEdit") Is Nothing Then
                            SelDocDetailID = Request.QueryString("DocDetailID")
                        End If
                End Select
            Else
                If Not Request.QueryString("ModeEdit") Is Nothing Then 'ModeEdit
                    SelDocDetailID = Request.QueryString("DocDetailID")
                End If

            End If

            ' The line whose DocDetailID matches is copied into the tmp values and is not drawn as
            ' a table row. Rows before it go to objRowList (tr1); once selRowEdit turns -1, later
            ' rows go to objNewRowList (tr2). With 5 lines and the third selected, indexes 0–1
            ' land in tr1, index 2 in the edit row, and 3–4 in tr2. With no match, every row lands
            ' in tr1.
            For ndx As Integer = 0 To objDocData.DocDetailList.Count - 1
                If SelDocDetailID = objDocData.DocDetailList(ndx).DocDetailID Then
                    findSelectedMaterial = True
                    tmpMaterialCode = objDocData.DocDetailList(ndx).MaterialCode
                    tmpMaterialUnitID = objDocData.DocDetailList(ndx).UnitID
                    tmpVatType = objDocData.DocDetailList(ndx).MaterialVATType
                    tmpMaterialAmount = objDocData.DocDetailList(ndx).Amount
                    tmpMaterialPrice = objDocData.DocDetailList(ndx).PricePerUnit

                    ' A stored discount amount takes precedence over a percentage, and ddlDiscount
                    ' is switched to match. When both are zero the list keeps its posted value.
                    If objDocData.DocDetailList(ndx).DiscountAmount > 0 Then
                        tmpDiscount = objDocData.DocDetailList(ndx).DiscountAmount
                        Me.ddlDiscount.SelectedValue = 1

                    ElseIf objDocData.DocDetailList(ndx).DiscountPercent > 0 Then
                        tmpDiscount = objDocData.DocDetailList(ndx).DiscountPercent
                        Me.ddlDiscount.SelectedValue = 2
                        isDiscountPercent = True

                    End If

                    tmpMaterialNetPrice = objDocData.DocDetailList(ndx).MaterialNetPrice
                    selRowEdit = -1
                    ' Records the line's position in DocDetailList, not its ID. btnSaveMaterial
                    ' passes this index to UpdateMaterialInDocDetial.
                    Me.hdfIndexList.Value = ndx

                Else

                    If selRowEdit > -1 Then
                        ' newRow alternates the row1 and row0 classes across both lists. The
                        ' skipped edited line does not toggle it, so the striping continues
                        ' unbroken.
                        If newRow = 0 Then
                            objRowList.Append("<tr class=""row1""" & tmpSpan & ">")
                            newRow = 1
                        Else
                            objRowList.Append("<tr class=""row0""" & tmpSpan & ">")
                            newRow = 0
                        End If

                        ' The first cell numbers rows as ndx + 1, so numbering still counts the
                        ' line moved into the edit row. The checkbox value is the DocDetailID used
                        ' by btnDelete.
                        objRowList.Append("<td style=""text-align:center;"">" & ndx + 1 & "</td>")
                        objRowList.Append("<td style=""text-align:center;""><input type=""checkbox"" id=""cb" & ndx & """ class=""chks_12"" name=""chk"" value=""" & objDocData.DocDetailList(ndx).DocDetailID & """></td>")
                        ' The material code becomes an Action=3 edit link only for Issued
                        ' documents whose type is not limited to price edits. This is the same
                        ' condition that shows the edit row.
                        If objDocData.DocumentStatus = DocumentStatusType.Issued And canModifyOnlyPrice = False Then
                            objRowList.Append("<td style=""text-align:left;""><a href=""ReceiveFromTransferWithCostDocument.aspx?Action=3&ModeEdit=1&DocDetailID=" & objDocData.DocDetailList(ndx).DocDetailID & "&DocumentID=" & Me.hdfDocumentID.Value & "&DocumentShopID=" & Me.hdfDocumentShopID.Value & pms_url & """>" & HttpUtility.HtmlEncode(objDocData.DocDetailList(ndx).MaterialCode) & "</a></td>")
                        Else
                            objRowList.Append("<td style=""text-align:left;"">" & HttpUtility.HtmlEncode(objDocData.DocDetailList(ndx).MaterialCode) & "</td>")
                        End If
                        objRowList.Append(" <td style=""text-align:left;"">" & HttpUtility.HtmlEncode(objDocData.DocDetailList(ndx).MaterialName) & "</td>")
                        objRowList.Append("<td style=""text-align:center;"">" & objDocData.DocDetailList(ndx).Amount.ToString(formatObject.MaterialQtyFormat, InvC) & "</td>")
                        objRowList.Append("<td style=""text-align:left;"">" & objDocData.DocDetailList(ndx).UnitName & "</td>")
                        objRowList.Append("<td style=""text-align:right;"">" & objDocData.DocDetailList(ndx).PricePerUnit.ToString(formatObject.CurrencyFormat, InvC) & "</td>")
                        objRowList.Append("<td style=""text-align:right;"">" & objDocData.DocDetailList(ndx).MaterialDiscount.ToString(formatObject.CurrencyFormat, InvC) & "</td>")
                        ' VAT type 0, 1 and 2 print N, E and V. Any other value writes no cell,
                        ' which shifts the later columns left.
                        Select Case objDocData.DocDetailList(ndx).MaterialVATType
                            Case 0
                                objRowList.Append("<td style=""text-align:center;"">N</td>")
                            Case 1
                                objRowList.Append("<td style=""text-align:center;"">E</td>")
                            Case 2
                                objRowList.Append("<td style=""text-align:center;"">V</td>")
                        End Select
                        ' For VAT type 2 the line total shown is net price plus MaterialVAT. For
                        ' example, net 100.00 and VAT 7.00 display 107.00. Other types show the
                        ' net price alone.
                        If objDocData.DocDetailList(ndx).MaterialVATType = 2 Then
                            objRowList.Append("<td style=""text-align:right;"">" & (objDocData.DocDetailList(ndx).MaterialVAT + objDocData.DocDetailList(ndx).MaterialNetPrice).ToString(formatObject.CurrencyFormat, InvC) & "</td>")
                        Else
                            objRowList.Append("<td style=""text-align:right;"">" & objDocData.DocDetailList(ndx).MaterialNetPrice.ToString(formatObject.CurrencyFormat, InvC) & "</td>")
                        End If

                        objRowList.Append("<td>")

                        objRowList.Append("</td>")

                        objRowList.Append("</tr>")
                    Else

                        ' Same cells as the tr1 branch above, written to tr2 for rows after the
                        ' edited line.
                        If newRow = 0 Then
                            objNewRowList.Append("<tr class=""row1""" & tmpSpan & ">")
                            newRow = 1
                        Else
                            objNewRowList.Append("<tr class=""row0""" & tmpSpan & ">")
                            newRow = 0
                        End If
                        objNewRowList.Append("<td style=""text-align:center;"">" & ndx + 1 & "</td>")
                        objNewRowList.Append("<td style=""text-align:center;""><input type=""checkbox"" id=""cb" & ndx & """ class=""chks_12"" name=""chk"" value=""" & objDocData.DocDetailList(ndx).DocDetailID & """></td>")
                        If objDocData.DocumentStatus = DocumentStatusType.Issued And canModifyOnlyPrice = False Then
                            objNewRowList.Append("<td style=""text-align:left;""><a href=""ReceiveFromTransferWithCostDocument.aspx?Action=3&ModeEdit=1&DocDetailID=" & objDocData.DocDetailList(ndx).DocDetailID & "&DocumentID=" & Me.hdfDocumentID.Value & "&DocumentShopID=" & Me.hdfDocumentShopID.Value & pms_url & """>" & HttpUtility.HtmlEncode(objDocData.DocDetailList(ndx).MaterialCode) & "</a></td>")
                        Else
                            objNewRowList.Append("<td style=""text-align:left;"">" & HttpUtility.HtmlEncode(objDocData.DocDetailList(ndx).MaterialCode) & "</td>")
                        End If
                        objNewRowList.Append(" <td style=""text-align:left;"">" & HttpUtility.HtmlEncode(objDocData.DocDetailList(ndx).MaterialName) & "</td>")
                        objNewRowList.Append("<td style=""text-align:center;"">" & objDocData.DocDetailList(ndx).Amount.ToString(formatObject.MaterialQtyFormat, InvC) & "</td>")
                        objNewRowList.Append("<td style=""text-align:left;"">" & objDocData.DocDetailList(ndx).UnitName & "</td>")
                        objNewRowList.Append("<td style=""text-align:right;"">" & objDocData.DocDetailList(ndx).PricePerUnit.ToString(formatObject.CurrencyFormat, InvC) & "</td>")
                        objNewRowList.Append("<td style=""text-align:right;"">" & objDocData.DocDetailList(ndx).MaterialDiscount.ToString(formatObject.CurrencyFormat, InvC) & "</td>")

                        Select Case objDocData.DocDetailList(ndx).MaterialVATType
                            Case 0
                                objNewRowList.Append("<td style=""text-align:center;"">N</td>")
                            Case 1
                                objNewRowList.Append("<td style=""text-align:center;"">E</td>")
                            Case 2
                                objNewRowList.Append("<td style=""text-align:center;"">V</td>")
                        End Select

                        If objDocData.DocDetailList(ndx).MaterialVATType = 2 Then
                            objNewRowList.Append("<td style=""text-align:right;"">" & (objDocData.DocDetailList(ndx).MaterialVAT + objDocData.DocDetailList(ndx).MaterialNetPrice).ToString(formatObject.CurrencyFormat, InvC) & "</td>")
                        Else
                            objNewRowList.Append("<td style=""text-align:right;"">" & objDocData.DocDetailList(ndx).MaterialNetPrice.ToString(formatObject.CurrencyFormat, InvC) & "</td>")
                        End If

                        objNewRowList.Append("<td>")

                        objNewRowList.Append("</td>")

                        objNewRowList.Append("</tr>")
                    End If

                End If

            Next
        End If


        ' Summary totals are shown only from Issued onward. A draft leaves the summary labels at
        ' their markup text.
        If objDocData.DocumentStatus >= DocumentStatusType.Issued Then 'Document Issue/approve/Owner Logistic/Postreceive/closed
            Me.lbSubTotal.Text = objDocData.DocSummary.SubTotal.ToString(formatObject.CurrencyFormat, InvC)
            Me.lbDiscount.Text = objDocData.DocSummary.Discount.ToString(formatObject.CurrencyFormat, InvC)
            Me.lbNetPrice.Text = objDocData.DocSummary.NetPrice.ToString(formatObject.CurrencyFormat, InvC)
            Me.lbTotalVAT.Text = objDocData.DocSummary.TotalVAT.ToString(formatObject.CurrencyFormat, InvC)
            Me.lbGrandTotal.Text = objDocData.DocSummary.GrandTotal.ToString(formatObject.CurrencyFormat, InvC)
        End If

        ' The footer spans the 11 table columns. Each staff ID above zero costs one StaffInfo
        ' lookup.
        objfoot.Append("<tfoot>")
        objfoot.Append("<tr style=""height:25px;"">")
        objfoot.Append("<td colspan=""11"">")
        objfoot.Append("<div class=""pagination"">")
        If objDocData.InsertStaffID > 0 Then
            objfoot.Append("<span style=""font-weight : bold;"">Created by: </span><span>" & StaffInfo(objDocData.InsertStaffID) & "</span> &nbsp;&nbsp;")
        End If
        If objDocData.UpdateStaffID > 0 Then
            objfoot.Append("<span style=""font-weight : bold;"">Updated by: </span><span>" & StaffInfo(objDocData.UpdateStaffID) & "</span> &nbsp;&nbsp;")
        End If
        If objDocData.ApproveDocStaffID > 0 Then
            objfoot.Append("<span style=""font-weight : bold;"">Approve by: </span><span>" & StaffInfo(objDocData.ApproveDocStaffID) & "</span> &nbsp;&nbsp;")
        End If
        If objDocData.CancelStaffID > 0 Then
            objfoot.Append("<span style=""font-weight : bold;"">Cancel by: </span><span>" & StaffInfo(objDocData.CancelStaffID) & "</span> &nbsp;&nbsp;")
        End If
        objfoot.Append("</div>")
        objfoot.Append("</td>")
        objfoot.Append("</tr>")
        objfoot.Append("</tfoot>")

        ' The edit row uses the same Issued and not-price-only condition as the code links, so a
        ' line can only be edited where a link to edit it is shown.
        If docData.DocumentStatus = DocumentStatusType.Issued And canModifyOnlyPrice = False Then
            Me.trEdit.Style.Add("display", "")
        Else
            Me.trEdit.Style.Add("display", "none")
        End If

        ' tr1 receives the rows before the edited line and tr2 the rows after it. Both are
        ' replaced wholesale on each render.
        Me.tr1.Text = objRowList.ToString
        Me.tr2.Text = objNewRowList.ToString

        Me.ft.Text = objfoot.ToString

        ' Fills the edit row from the selected line. The material is re-queried for its name.
        ' UnitName rebuilds the unit list with the line's unit selected and sets txtPricePerUnit
        ' to that unit's default price.
        If findSelectedMaterial = True Then
            Dim msgAlert As String = ""
            ' Only the first match is used. If the code no longer finds a material, the edit row
            ' is left unfilled and only focus is set.
            Dim materialSelCode As List(Of ListMaterialDetail_Data) = SearchMaterialByCodeAndName(docData, tmpMaterialCode, msgAlert)
            If materialSelCode.Count > 0 Then
                Me.btnSaveMaterial.Disabled = False
                Me.txtCode.Text = tmpMaterialCode
                Me.txtAmount.Text = tmpMaterialAmount.ToString(formatObject.MaterialQtyFormat, InvC)

                Me.lbMaterialName.Text = HttpUtility.HtmlEncode(materialSelCode(0).MaterialName)
                Me.lbMaterialName.ForeColor = System.Drawing.Color.Black
                Me.txtDiscount.Text = tmpDiscount.ToString(formatObject.CurrencyFormat, InvC)
                UnitName(docData, FocusControl.Price, SelDocDetailID, materialSelCode(0).MaterialID, tmpMaterialUnitID, Request.QueryString("DocumentShopID"))
                Me.txtDiscount.Text = tmpDiscount.ToString(formatObject.CurrencyFormat, InvC)
                Me.ddlVAT.SelectedValue = tmpVatType


                ' For the Amount, Price, Discount and VAT refreshes, the price is read back from
                ' txtPricePerUnit as UnitName left it. Otherwise the line's stored price is
                ' written into the box. Either way CalculateMaterialTotalPrice recomputes the
                ' total shown in lbTotal from amount, price, discount, discount type and VAT type.
                Select Case actionBy
                    Case FocusControl.Amount, FocusControl.Price, FocusControl.Discount, FocusControl.VAT
                        tmpMaterialPrice = txtPricePerUnit.Text
                        tmpMaterialNetPrice = objInv.CalculateMaterialTotalPrice(tmpMaterialAmount, tmpMaterialPrice, tmpDiscount, isDiscountPercent, tmpVatType)

                    Case Else
                        txtPricePerUnit.Text = tmpMaterialPrice
                        tmpMaterialNetPrice = objInv.CalculateMaterialTotalPrice(tmpMaterialAmount, tmpMaterialPrice, tmpDiscount, isDiscountPercent, tmpVatType)

                End Select


                Me.lbTotal.Text = tmpMaterialNetPrice.ToString(formatObject.CurrencyFormat, InvC)
            End If

            ' Moves the cursor to the field after the one that triggered the refresh. VAT moves to
            ' the save button only in Actions 2 and 3.
            Select Case actionBy
                Case FocusControl.Amount
                    Me.txtPricePerUnit.Focus()
                Case FocusControl.Price
                    Me.txtDiscount.Focus()
                Case FocusControl.Discount
                    Me.ddlDiscount.Focus()
                Case FocusControl.isDiscount
                    Me.ddlVAT.Focus()
                Case FocusControl.VAT
                    If Not Request.QueryString("Action") Is Nothing Then
                        If Request.QueryString("Action") = 2 Then
                            Me.btnSaveMaterial.Focus()
                        ElseIf Request.QueryString("Action") = 3 Then
                            Me.btnSaveMaterial.Focus()
                        Else

                        End If

                    End If

                Case FocusControl.Unit
                    Me.txtDiscount.Focus()
            End Select

        Else
            ' First render after a material is chosen in the search popup. The selMaterial and
            ' MaterialCode query values are read here. The row is filled with the material's
            ' AddAmount, a zero discount, its tax type, and its default unit and price (UnitName
            ' with -1), then totalled. An unknown code shows "No Data" in red, disables saving and
            ' zeroes the inputs.
            If Not Request.QueryString("selMaterial") Is Nothing And actionBy = FocusControl.Initail Then
                'First Time selected Material
                Dim msgAlert As String = ""
                Dim materialSelCode As List(Of ListMaterialDetail_Data) = SearchMaterialByCodeAndName(docData, Request.QueryString("MaterialCode"), msgAlert)
                If materialSelCode.Count > 0 Then
                    Me.btnSaveMaterial.Disabled = False
                    Me.txtCode.Text = Request.QueryString("MaterialCode")

                    Me.lbMaterialName.Text = HttpUtility.HtmlEncode(materialSelCode(0).MaterialName)
                    Me.lbMaterialName.ForeColor = System.Drawing.Color.Black
                    Me.txtAmount.Text = materialSelCode(0).AddAmount.ToString(formatObject.MaterialQtyFormat, InvC)

                    Me.txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)
                    Me.ddlVAT.SelectedValue = materialSelCode(0).MaterialTaxType

                    UnitName(docData, FocusControl.Code, SelDocDetailID, materialSelCode(0).MaterialID, -1, Request.QueryString("DocumentShopID"))


                    ' Non-numeric text in the amount, price or discount box leaves that value at 0
                    ' for the total below.
                    If IsNumeric(Me.txtAmount.Text) Then
                        tmpMaterialAmount = Me.txtAmount.Text
                    Else

                    End If

                    If IsNumeric(Me.txtPricePerUnit.Text) Then
                        tmpMaterialPrice = Me.txtPricePerUnit.Text
                    Else

                    End If

                    If IsNumeric(Me.txtDiscount.Text) Then
                        tmpDiscount = Me.txtDiscount.Text
                    Else

                    End If

                    tmpMaterialNetPrice = objInv.CalculateMaterialTotalPrice(tmpMaterialAmount, tmpMaterialPrice, tmpDiscount, isDiscountPercent, materialSelCode(0).MaterialTaxType)

                    Me.lbTotal.Text = tmpMaterialNetPrice.ToString(formatObject.CurrencyFormat, InvC)

                Else
                    'No Data
                    Me.btnSaveMaterial.Disabled = True
                    Me.lbMaterialName.Text = "No Data"
                    Me.lbMaterialName.ForeColor = System.Drawing.Color.Red
                    Me.txtAmount.Text = Zero.ToString(formatObject.MaterialQtyFormat, InvC)
                    Me.txtCode.Focus()

                    Me.txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)
                    ' Material 0 with unit -1 rebuilds the unit list for no material. If the
                    ' module returns nothing, a single "--" entry with value -1 is shown.
                    UnitName(docData, FocusControl.Code, -1, 0, -1, Request.QueryString("DocumentShopID"))

                    Me.lbTotal.Text = ""
                    Me.txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)
                    Me.txtPricePerUnit.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)

                End If

            Else
                ' No line selected and no fresh pick: only the cursor is moved, using the same
                ' order as above.
                Select Case actionBy
                    Case FocusControl.Amount
                        Me.txtPricePerUnit.Focus()
                    Case FocusControl.Price
                        Me.txtDiscount.Focus()
                    Case FocusControl.Discount
                        Me.ddlDiscount.Focus()
                    Case FocusControl.isDiscount
                        Me.ddlVAT.Focus()
                    Case FocusControl.VAT
                        If Not Request.QueryString("Action") Is Nothing Then
                            If Request.QueryString("Action") = 2 Then
                                Me.btnSaveMaterial.Focus()
                            ElseIf Request.QueryString("Action") = 3 Then
                                Me.btnSaveMaterial.Focus()
                            Else

                            End If

                        End If

                    Case FocusControl.Unit
                        Me.txtDiscount.Focus()
                End Select
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills the year list from Shops.DropDownListDate.Year. With 0 every year is listed. With a
    ''' year, only the matching item is added, which locks the list to that value. If no item
    ''' matches, the list stays empty.
    ''' </summary>
    Sub ShowYear(ByVal selYear As Integer)
        Dim objItem As ListItem

        Me.RdoDocs_DdlYear.Items.Clear()
        Dim source As List(Of DropDownListDate_Data) = Shops.DropDownListDate.Year(langID, 3)
        If source.Count > 0 Then

            If selYear = 0 Then
                For ndx As Integer = 0 To source.Count - 1
                    objItem = New ListItem
                    objItem.Text = source(ndx).Text
                    objItem.Value = source(ndx).Value
                    Me.RdoDocs_DdlYear.Items.Add(objItem)
                Next
            Else
                For ndx As Integer = 0 To source.Count - 1
                    If selYear = source(ndx).Value Then
                        objItem = New ListItem
                        objItem.Text = source(ndx).Text
                        objItem.Value = source(ndx).Value
                        Me.RdoDocs_DdlYear.Items.Add(objItem)
                        Exit For
                    End If
                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same pattern as ShowYear for months: 0 lists all, any other value keeps only that month.
    ''' </summary>
    Sub ShowMonth(ByVal selMonth As Integer)
        Dim objItem As ListItem

        Me.RdoDocs_DdlMonth.Items.Clear()
        Dim source As List(Of DropDownListDate_Data) = Shops.DropDownListDate.Month(langID)
        If source.Count > 0 Then
            If selMonth = 0 Then
                For ndx As Integer = 0 To source.Count - 1
                    objItem = New ListItem
                    objItem.Text = source(ndx).Text
                    objItem.Value = source(ndx).Value
                    Me.RdoDocs_DdlMonth.Items.Add(objItem)
                Next
            Else
                For ndx As Integer = 0 To source.Count - 1
                    If selMonth = source(ndx).Value Then
                        objItem = New ListItem
                        objItem.Text = source(ndx).Text
                        objItem.Value = source(ndx).Value
                        Me.RdoDocs_DdlMonth.Items.Add(objItem)
                        Exit For
                    End If
                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same pattern as ShowYear for days: 0 lists all, any other value keeps only that day.
    ''' </summary>
    Sub ShowDay(ByVal selDay As Integer)
        Dim objItem As ListItem

        Me.RdoDocs_DdlDay.Items.Clear()
        Dim source As List(Of DropDownListDate_Data) = Shops.DropDownListDate.Day(langID)

        If source.Count > 0 Then
            If selDay = 0 Then
                For ndx As Integer = 0 To source.Count - 1
                    objItem = New ListItem
                    objItem.Text = source(ndx).Text
                    objItem.Value = source(ndx).Value
                    Me.RdoDocs_DdlDay.Items.Add(objItem)
                Next
            Else
                For ndx As Integer = 0 To source.Count - 1
                    If selDay = source(ndx).Value Then
                        objItem = New ListItem
                        objItem.Text = source(ndx).Text
                        objItem.Value = source(ndx).Value
                        Me.RdoDocs_DdlDay.Items.Add(objItem)
                        Exit For
                    End If
                Next

            End If
        End If

    End Sub

    ''' <summary>
    ''' Turns an inventory ID into a display name. First it searches ListInventoryName for this role
    ''' and document type. Only when that list is empty does it fall back to GetInventoryView,
    ''' matching on ProductLevelID. If no match is found, the result is an empty string. ShowReport
    ''' calls it twice per render, each call repeating the lookup.
    ''' </summary>
    Function ShopInfo(ByVal selShop As Integer) As String
        Dim tmpShopName As String = ""
        Dim objSource As New List(Of Shop_Data)

        Dim objTOList As New List(Of ListInventory_Data)
        Dim msgAlert As String = ""

        objInv.ListInventoryName(staffRoleID, DocumentTypeID, objTOList, msgAlert)

        If objTOList.Count > 0 Then
            For ndx As Integer = 0 To objTOList.Count - 1
                If objTOList(ndx).InventoryID = selShop Then
                    tmpShopName = objTOList(ndx).InventoryName
                    Exit For
                End If
            Next

        Else
            objSource = Shops.GetInventoryView(objDB, objCnn, InvId, staffRoleID)
            If objSource.Count > 0 Then
                For ndx As Integer = 0 To objSource.Count - 1
                    If objSource(ndx).ProductLevelID = selShop Then
                        tmpShopName = objSource(ndx).ProductLevelName
                        Exit For
                    End If
                Next
            End If
            'Get Shop By Data
        End If

        ShopInfo = tmpShopName
    End Function

    ''' <summary>
    ''' Sets the enabled and visible state of the document buttons from the document status. Save,
    ''' Approve, Cancel and Delete get confirm() prompts that stop the postback when the user
    ''' declines. Approve and Cancel also depend on the staff rights reported by objInv. Statuses
    ''' not named below leave the markup defaults. SetLanguage must already have run so the prompts
    ''' have text.
    ''' </summary>
    Sub DisableButton(ByVal docData As POSInventoryPOROModule.Document_Data)
        Dim msgRedirect As String = ""
        ' The same search window the create button opens (Action=7). It is built ahead of time so
        ' a void document can open it automatically.
        msgRedirect = "window.open('SearchTranferOrRequestDocument.aspx?Action=7&RequestFormID=ReceiveFromTransferWithCostDocument&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url & "','_blank','location=1,status=1,scrollbars=1,width=980,height=600')"

        Me.btnSave.Attributes("onclick") = "if (! confirm('" & msgSave & "')) return false;"
        Me.btnAppove.Attributes("onclick") = "if (! confirm('" & msgApprove & "')) return false;"
        Me.btnCancelDocment.Attributes("onclick") = "if (! confirm('" & msgCancel & "')) return false;"
        Me.btnDelete.Attributes("onclick") = "if (! confirm('" & msgDelete & "')) return false;"

        Select Case docData.DocumentStatus
            ' Draft: saving and cancelling are allowed, while approve and print are disabled and
            ' hidden.
            Case DocumentStatusType.Draf 'Draft 0
                Me.btnCreateDocument.Disabled = False
                Me.btnSeachDocument.Disabled = False
                Me.btnSave.Disabled = False
                Me.btnAppove.Disabled = True ' If authorized then true

                Me.btnCancelDocment.Disabled = False
                Me.btnPrint.Disabled = True

                Me.btnAppove.Style.Add("display", "none")
                Me.btnPrint.Style.Add("display", "none")

            ' Void: nothing about the document can change, so the date lists, invoice and note are
            ' locked. New-document creation depends on StaffCanPODocument. The search window opens
            ' on load so another source can be picked.
            Case DocumentStatusType.Void 'Cancel Document
                If objInv.StaffCanPODocument Then
                    Me.btnCreateDocument.Disabled = False
                Else
                    Me.btnCreateDocument.Disabled = True
                End If

                Me.btnSeachDocument.Disabled = False
                Me.btnSave.Disabled = True
                Me.btnAppove.Disabled = True
                Me.btnCancelDocment.Disabled = True
                Me.btnPrint.Disabled = True

                Me.RdoDocs_DdlDay.Enabled = False
                Me.RdoDocs_DdlMonth.Enabled = False
                Me.RdoDocs_DdlYear.Enabled = False
                Me.txtInvoice.ReadOnly = True
                Me.txtNote.ReadOnly = True

                Me.btnSave.Style.Add("display", "none")
                Me.btnAppove.Style.Add("display", "none")
                Me.btnCancelDocment.Style.Add("display", "none")
                Me.btnPrint.Style.Add("display", "none")

                Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", msgRedirect, True)

            ' Issued: save and print are available, and approve and cancel follow the staff's
            ' rights.
            Case DocumentStatusType.Issued
                Me.btnCreateDocument.Disabled = False
                Me.btnSeachDocument.Disabled = False
                Me.btnSave.Disabled = False


                If objInv.StaffCanApproveDocument Then
                    Me.btnAppove.Disabled = False
                Else
                    Me.btnAppove.Disabled = True
                End If

                If objInv.StaffCanCancelDocument Then
                    Me.btnCancelDocment.Disabled = False
                Else
                    Me.btnCancelDocment.Disabled = True
                End If

                Me.btnPrint.Disabled = False

                Me.btnPrint.Style.Add("display", "")

            ' From approval onward, save, approve and cancel are disabled. Save and approve are
            ' also hidden, while cancel stays visible but inactive. Print remains available.
            Case DocumentStatusType.Approved, 3, 4, 99 'Approved / Owner Logistic / Postreceive / Closed
                Me.btnCreateDocument.Disabled = False
                Me.btnSeachDocument.Disabled = False

                Me.btnSave.Disabled = True
                Me.btnAppove.Disabled = True
                Me.btnCancelDocment.Disabled = True
                Me.btnPrint.Disabled = False

                Me.btnSave.Style.Add("display", "none")
                Me.btnAppove.Style.Add("display", "none")

        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds the unit list for a material from GetMaterialUnitNameForAddUpdateDocDetail. It
    ''' picks the unit and sets txtPricePerUnit to that unit's default price. A selUnitID above -1
    ''' picks that unit, and -1 picks the unit flagged IsDefault. If several match, the last one
    ''' wins. Material, chosen unit and detail ID are stored in hidden fields, which btnSaveMaterial
    ''' and ddlUnit_SelectedIndexChanged read on the next postback.
    ''' </summary>
    Sub UnitName(ByVal docData As Document_Data, ByVal actionby As Inventory_ReceiveFromTransferWithCostDocument.FocusControl, ByVal editDocDetailID As Integer, ByVal materialID As Integer, ByVal selUnitID As Integer, ByVal ShopID As Integer)

        Dim objSource As New List(Of MaterialUnitForDocDetail_Data)
        Dim defaultPrice As Decimal
        Dim objItem As ListItem
        Dim unitSelectID As Integer = 0
        Me.ddlUnit.Items.Clear()

        unitSelectID = 0
        defaultPrice = 0

        objSource = objInv.GetMaterialUnitNameForAddUpdateDocDetail(docData, editDocDetailID, materialID, False, ShopID)
        ' Example: units box (ID 5, price 120) and piece (ID 7, price 10, default). selUnitID -1
        ' gives 7 and 10.00; selUnitID 5 gives 5 and 120.00; selUnitID 9 matches nothing, so
        ' unitSelectID stays 0 and the price box is left as it was.
        If objSource.Count > 0 Then
            For ndx As Integer = 0 To objSource.Count - 1
                objItem = New ListItem
                objItem.Text = objSource(ndx).UnitLargeName
                objItem.Value = objSource(ndx).UnitLargeID
                Me.ddlUnit.Items.Add(objItem)
                If selUnitID > -1 Then
                    If objSource(ndx).UnitLargeID = selUnitID Then
                        unitSelectID = objSource(ndx).UnitLargeID
                        defaultPrice = objSource(ndx).DefaultPrice
                    End If
                Else
                    If objSource(ndx).IsDefault = True Then
                        unitSelectID = objSource(ndx).UnitLargeID
                        defaultPrice = objSource(ndx).DefaultPrice
                    End If

                End If
            Next
        Else
            ' With no units, a single "--" entry with value -1 keeps the list non-empty.
            Me.ddlUnit.Items.Insert(0, "--")
            Me.ddlUnit.Items(0).Value = -1
        End If

        ' Only a positive matched unit ID changes the selection and the price. Otherwise the first
        ' list item shows and the price box is untouched.
        If unitSelectID > 0 Then
            Me.ddlUnit.SelectedValue = unitSelectID
            Me.txtPricePerUnit.Text = defaultPrice.ToString(formatObject.CurrencyFormat, InvC)
        Else

        End If

        Select Case actionby
            Case FocusControl.Unit
                If defaultPrice > Zero Then
                    Me.txtPricePerUnit.Text = defaultPrice.ToString(formatObject.CurrencyFormat, InvC)
                End If
        End Select

        Me.hdfMaterialID.Value = materialID
        ' Stores 0 when no unit matched, and btnSaveMaterial then sends the unit list's own
        ' selected value instead.
        Me.hdfMaterialUnitID.Value = unitSelectID
        Me.hdfDocDetailID.Value = editDocDetailID

    End Sub
#End Region

#Region "Class Document and StockCard"

    ''' <summary>
    ''' Handles a typed material code (txtCode_TextChanged). It reloads the document from the query
    ''' string and resets the buttons, then fills the edit row the way a fresh pick does: the
    ''' material's AddAmount, zero discount, default unit and price, and its tax type, then the
    ''' total. In ModeEdit with Initail it only re-renders the document. A failed load falls back to
    ''' the working document.
    ''' </summary>
    Sub InitailMaterialInControl(ByVal actionBy As Inventory_ReceiveFromTransferWithCostDocument.FocusControl) 'Selection method Change
        Dim msgAlert As String = ""
        Dim findMaterial As List(Of ListMaterialDetail_Data)
        Dim isDiscountPercent As Boolean = False

        Dim tmpAmount As Decimal = 0

        Dim tmpPrice As Decimal = 0
        Dim tmpDiscount As Decimal = 0
        Dim tmpNetPrice As Decimal = 0


        If Me.ddlDiscount.SelectedValue = 2 Then
            isDiscountPercent = True
        End If

        If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), msgAlert) Then
            Call DisableButton(docData)

            ' txtCode_TextChanged passes Code, so even in ModeEdit a typed code goes through the
            ' lookup below.
            If Not Request.QueryString("ModeEdit") Is Nothing And actionBy = FocusControl.Initail Then
                Call ShowReport(docData, FocusControl.Initail)
            Else

                findMaterial = SearchMaterialByCodeAndName(docData, txtCode.Text, msgAlert)

                If findMaterial.Count > 0 Then
                    Me.btnSaveMaterial.Disabled = False

                    Me.lbMaterialName.Text = HttpUtility.HtmlEncode(findMaterial(0).MaterialName)
                    Me.lbMaterialName.ForeColor = System.Drawing.Color.Black
                    Me.txtAmount.Text = findMaterial(0).AddAmount.ToString(formatObject.MaterialQtyFormat, InvC)

                    Me.txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)

                    ' -1 for both the detail ID and the unit, so the material's default unit and
                    ' its default price are chosen.
                    UnitName(docData, FocusControl.Code, -1, findMaterial(0).MaterialID, -1, Request.QueryString("DocumentShopID"))

                    If IsNumeric(Me.txtAmount.Text) Then
                        tmpAmount = Me.txtAmount.Text
                    End If

                    If IsNumeric(Me.txtPricePerUnit.Text) Then
                        tmpPrice = Me.txtPricePerUnit.Text
                    End If

                    If IsNumeric(Me.txtDiscount.Text) Then
                        tmpDiscount = Me.txtDiscount.Text
                    End If

                    ' VAT follows the material's tax type, overriding any earlier choice in
                    ' ddlVAT.
                    Me.ddlVAT.SelectedValue = findMaterial(0).MaterialTaxType
                    tmpNetPrice = objInv.CalculateMaterialTotalPrice(tmpAmount, tmpPrice, tmpDiscount, isDiscountPercent, findMaterial(0).MaterialTaxType)
                    Me.lbTotal.Text = tmpNetPrice.ToString(formatObject.CurrencyFormat, InvC)
                Else
                    'No Data
                    Me.btnSaveMaterial.Disabled = True
                    Me.lbMaterialName.Text = "No Data"
                    Me.lbMaterialName.ForeColor = System.Drawing.Color.Red
                    Me.txtAmount.Text = Zero.ToString(formatObject.MaterialQtyFormat, InvC)
                    Me.txtCode.Focus()

                    Me.txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)
                    UnitName(docData, FocusControl.Code, -1, 0, -1, Request.QueryString("DocumentShopID"))

                    Me.lbTotal.Text = ""
                    Me.txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)
                    Me.txtPricePerUnit.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)

                End If
            End If

        Else
            'RedirectPage
            Me.msgResponse.Text = msgAlert
            Dim foundDocument As Boolean
            Call CheckDocument(staffID, msgAlert, foundDocument, docData)
            Call DisableButton(docData)
            Call ShowReport(docData, FocusControl.Initail)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the edit row for a material after one of its fields changes. The code comes from
    ''' txtCode, or from materialCode when updateRows is True. Unlike InitailMaterialInControl, it
    ''' keeps the typed amount and tries to keep the currently selected unit. In ModeEdit it hands
    ''' the refresh to ShowReport with the same focus value. An unknown code clears the row and
    ''' disables saving.
    ''' </summary>
    Sub SetMaterialInControl(ByVal focusControls As Inventory_ReceiveFromTransferWithCostDocument.FocusControl, ByVal materialCode As String, ByVal updateRows As Boolean)

        Dim msgAlert As String = ""
        Dim findMaterial As List(Of ListMaterialDetail_Data)
        Dim tmpCode As String = ""
        Dim tmpAmount As Decimal = 0

        Dim tmpPrice As Decimal = 0
        Dim tmpDiscount As Decimal = 0
        Dim tmpNetPrice As Decimal = 0

        Dim isDiscountPercent As Boolean = False

        If Me.ddlDiscount.SelectedValue = 2 Then
            isDiscountPercent = True
        End If

        If Not updateRows Then
            tmpCode = txtCode.Text
        Else
            tmpCode = materialCode
        End If


        ' Amount and discount are converted without an IsNumeric check, so non-numeric text raises
        ' a conversion error here.
        tmpAmount = Me.txtAmount.Text
        tmpDiscount = Me.txtDiscount.Text


        If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), msgAlert) Then
            Call DisableButton(docData)
            If Not Request.QueryString("ModeEdit") Is Nothing Then
                'initail show in mode Edit 
                Call ShowReport(docData, focusControls)
            Else
                findMaterial = SearchMaterialByCodeAndName(docData, tmpCode, msgAlert)

                If findMaterial.Count > 0 Then

                    Me.btnSaveMaterial.Disabled = False

                    Me.lbMaterialName.Text = HttpUtility.HtmlEncode(findMaterial(0).MaterialName)
                    Me.lbMaterialName.ForeColor = System.Drawing.Color.Black
                    Me.txtAmount.Text = tmpAmount.ToString(formatObject.MaterialQtyFormat, InvC)
                    ' The discount box is reset to zero, so the total below is computed without
                    ' any discount, even though one was read above.
                    Me.txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)

                    ' Passes the current unit selection so the chosen unit stays if the material
                    ' still offers it. Otherwise UnitName leaves the price box unchanged.
                    UnitName(docData, focusControls, -1, findMaterial(0).MaterialID, ddlUnit.SelectedValue, Request.QueryString("DocumentShopID"))

                    If IsNumeric(Me.txtAmount.Text) Then
                        tmpAmount = Me.txtAmount.Text
                    End If

                    If IsNumeric(Me.txtPricePerUnit.Text) Then
                        tmpPrice = Me.txtPricePerUnit.Text
                    End If

                    If IsNumeric(Me.txtDiscount.Text) Then
                        tmpDiscount = Me.txtDiscount.Text
                    End If
                    Me.ddlVAT.SelectedValue = findMaterial(0).MaterialTaxType
                    tmpNetPrice = objInv.CalculateMaterialTotalPrice(tmpAmount, tmpPrice, tmpDiscount, isDiscountPercent, findMaterial(0).MaterialTaxType)
                    Me.lbTotal.Text = tmpNetPrice.ToString(formatObject.CurrencyFormat, InvC)
                Else
                    're set data in Screen
                    Me.btnSaveMaterial.Disabled = True
                    Me.lbMaterialName.Text = "No Data"
                    Me.lbMaterialName.ForeColor = System.Drawing.Color.Red
                    Me.txtAmount.Text = Zero.ToString(formatObject.MaterialQtyFormat, InvC)
                    Me.txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)
                    UnitName(docData, focusControls, -1, 0, ddlUnit.SelectedValue, Request.QueryString("DocumentShopID"))
                    Me.txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)
                    Me.txtPricePerUnit.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)
                End If

                Select Case focusControls
                    Case FocusControl.Amount
                        Me.txtPricePerUnit.Focus()
                    Case FocusControl.Price
                        Me.txtDiscount.Focus()
                    Case FocusControl.Discount
                        Me.ddlDiscount.Focus()
                    Case FocusControl.isDiscount
                        Me.ddlVAT.Focus()
                    Case FocusControl.VAT
                        If Not Request.QueryString("Action") Is Nothing Then
                            If Request.QueryString("Action") = 2 Then
                                Me.btnSaveMaterial.Focus()
                            ElseIf Request.QueryString("Action") = 3 Then
                                Me.btnSaveMaterial.Focus()
                            Else

                            End If

                        End If

                    Case FocusControl.Unit
                        Me.txtDiscount.Focus()
                End Select

            End If
        Else
            'RedirectPage
            Me.msgResponse.Text = msgAlert
            Dim foundDocument As Boolean
            Call CheckDocument(staffID, msgAlert, foundDocument, docData)
            Call DisableButton(docData)
            Call ShowReport(docData, FocusControl.Initail)
        End If

    End Sub

    ''' <summary>
    ''' Reloads the document from the query string, then adds one line through
    ''' AddDocDetailForRODocument. If either step fails, a startup script shows resultText in an
    ''' alert and sends the browser to default.aspx. The caller's re-render is then only briefly
    ''' visible.
    ''' </summary>
    Function AddMaterialInDocDetial(ByVal materialId As Integer, ByVal Amount As Decimal, ByVal UnitId As Integer, ByVal price As Decimal, ByVal discountAmount As Decimal, ByVal discountPercent As Decimal, ByVal vatType As Integer, ByRef resultText As String) As Boolean

        If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), resultText) Then
            If objInv.AddDocDetailForRODocument(docData, materialId, Amount, UnitId, price, discountAmount, discountPercent, vatType, resultText) Then
                AddMaterialInDocDetial = True
            Else
                'RedirectPage
                ClientScript.RegisterStartupScript(Me.GetType(), "myalert", "alert('" & resultText & "');window.location='../default.aspx?a=1&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&InvenID=" & Request.QueryString("InvenID") & "';", True)
                AddMaterialInDocDetial = False
            End If
        Else
            ClientScript.RegisterStartupScript(Me.GetType(), "myalert", "alert('" & resultText & "');window.location='../default.aspx?a=1&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&InvenID=" & Request.QueryString("InvenID") & "';", True)
            AddMaterialInDocDetial = False
        End If
    End Function

    ''' <summary>
    ''' indexList is the line's position in DocDetailList, taken from hdfIndexList, not its
    ''' DocDetailID. The document is reloaded first, so a change in line order between requests
    ''' would point at a different line. Failures only return False, with the reason in resultText.
    ''' </summary>
    Function UpdateMaterialInDocDetial(ByVal indexList As Integer, ByVal materialId As Integer, ByVal Amount As Decimal, ByVal UnitId As Integer, ByVal price As Decimal, ByVal discountAmount As Decimal, ByVal discountPercent As Decimal, ByVal vatType As Integer, ByRef resultText As String) As Boolean

        If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), resultText) Then
            If objInv.UpdateDocDetailForRODocument(docData, indexList, materialId, Amount, UnitId, price, discountAmount, discountPercent, vatType, resultText) Then
                UpdateMaterialInDocDetial = True
            Else
                UpdateMaterialInDocDetial = False
            End If
        Else
            UpdateMaterialInDocDetial = False
        End If

    End Function

    ''' <summary>
    ''' docDetailId holds the DocDetailIDs posted from the row checkboxes. The document is reloaded
    ''' first so the module deletes from its current state.
    ''' </summary>
    Function DeleteMaterialInDocDetail(ByVal docDetailId() As Integer, ByRef resultText As String) As Boolean
        If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), resultText) Then
            If objInv.DeleteDocDetail(docDetailId, docData, resultText) Then
                'RedirectPage
                DeleteMaterialInDocDetail = True
            Else
                'RedirectPage
                DeleteMaterialInDocDetail = False
            End If
        Else
            'RedirectPage
            DeleteMaterialInDocDetail = False
        End If
    End Function

    ''' <summary>
    ''' Returns the materials Material_GetMaterialByCode finds for the code in the context of this
    ''' document. The result may be empty. Every caller uses only the first entry.
    ''' </summary>
    Function SearchMaterialByCodeAndName(ByVal docData As POSInventoryPOROModule.Document_Data, ByVal searchCode As String, ByRef resultText As String) As List(Of POSInventoryPOROModule.ListMaterialDetail_Data)
        Dim findMaterialData As New List(Of POSInventoryPOROModule.ListMaterialDetail_Data)
        objInv.Material_GetMaterialByCode(searchCode, docData, findMaterialData, resultText)
        SearchMaterialByCodeAndName = findMaterialData
    End Function

    ''' <summary>
    ''' Returns the staff member's first and last name joined by two spaces, or an empty string when
    ''' the lookup fails.
    ''' </summary>
    Function StaffInfo(ByVal selStaffID As Integer) As String
        Dim objSource As Staff_Data
        Dim msgAlert As String = ""
        Dim tmpName As String = ""
        If Staffs.StaffInfo(objDB, objCnn, selStaffID, objSource, msgAlert) Then
            tmpName = objSource.StaffFirstName & "  " & objSource.StaffLastName
        Else
            tmpName = ""
        End If

        StaffInfo = tmpName
    End Function

    ''' <summary>
    ''' Creates a receive document from a transfer through NewRODocumentFromTransfer. The hidden
    ''' fields are written on both outcomes. Page_Load only uses them for its redirect on success.
    ''' </summary>
    Function CreateNewDocument(ByVal refDocumentID As Integer, ByVal refDocumentShopID As Integer, ByVal refDocumentStatus As Integer, ByVal toInventoryID As Integer, ByVal fromInvID As Integer, ByRef resultText As String) As Boolean
        If objInv.NewRODocumentFromTransfer(DocumentTypeID, refDocumentID, refDocumentShopID, refDocumentStatus, toInventoryID, fromInvID, docData, resultText) Then
            Me.hdfDocumentID.Value = docData.DocumentID
            Me.hdfDocumentShopID.Value = docData.DocumentShopID
            CreateNewDocument = True
        Else
            Me.hdfDocumentID.Value = docData.DocumentID
            Me.hdfDocumentShopID.Value = docData.DocumentShopID
            CreateNewDocument = False
        End If
    End Function

    ''' <summary>
    ''' Saves the header fields onto the docData that LoadNewDocument filled, so the document must
    ''' be loaded first, as btnSave does.
    ''' </summary>
    Function SaveDocument(ByVal DocumentDate As Date, ByVal note As String, ByVal invoiceNo As String, ByRef resultText As String) As Boolean
        If objInv.SaveROFromTransferDocumentDataIntoDB(docData, DocumentDate, note, invoiceNo, resultText) Then
            'RedirectPage
            SaveDocument = True
        Else
            'RedirectPage
            SaveDocument = False
        End If
    End Function

    ''' <summary>
    ''' Cancels the loaded document through objInv. The result and reason come back to the caller.
    ''' </summary>
    Function CancelDocment(ByRef docData As POSInventoryPOROModule.Document_Data, ByRef resultText As String) As Boolean
        If objInv.CancelDocument(docData, resultText) Then
            'RedirectPage
            CancelDocment = True
        Else
            'RedirectPage
            CancelDocment = False
        End If
    End Function

    ''' <summary>
    ''' Checks the approval date first, then approves with the date that check returned. When the
    ''' check fails, approval is not attempted.
    ''' </summary>
    Function ApproveDocument(ByRef docData As POSInventoryPOROModule.Document_Data, ByRef resultText As String) As Boolean
        Dim approveDate As Date
        If CheckApproveDateDocument(docData, approveDate, resultText) Then
            If objInv.ApproveROFromTransferDocumentData(docData, approveDate, resultText) Then
                'RedirectPage
                ApproveDocument = True
            Else
                'RedirectPage
                ApproveDocument = False
            End If
        Else
            'RedirectPage
            ApproveDocument = False
        End If
    End Function

    ''' <summary>
    ''' On a failed date check, newDocumentDate is set to the document's own date and False is
    ''' returned. The reason is left in resultText.
    ''' </summary>
    Function CheckApproveDateDocument(ByRef docData As POSInventoryPOROModule.Document_Data, ByRef newDocumentDate As Date, ByRef resultText As String) As Boolean
        If objInv.Document_CheckValidDateForApproveDocument(docData, newDocumentDate, resultText) = False Then
            newDocumentDate = docData.DocumentDate
            CheckApproveDateDocument = False
        Else
            CheckApproveDateDocument = True
        End If
    End Function

    ''' <summary>
    ''' Finds this staff's working document of this type. A Draft found this way is cancelled on the
    ''' spot and rendered, and the hidden fields take its IDs. The return value of CancelDocument is
    ''' not checked. Callers ignore this function's result and still call DisableButton and
    ''' ShowReport, so a found draft is rendered twice. When the search fails, the hidden fields
    ''' keep their previous values.
    ''' </summary>
    Function CheckDocument(ByVal workStaffID As Integer, ByRef resultText As String, ByRef foundDocument As Boolean, ByRef docData As Document_Data) As Boolean
        If objInv.SearchWorkingDocumentForThisStaff(workStaffID, DocumentTypeID, foundDocument, docData, resultText) Then
            If docData.DocumentStatus = DocumentStatusType.Draf Then 'Drafting
                'ธุระกิจใหม่ Chg 16/5/2012
                objInv.CancelDocument(docData, resultText)
                Call ShowReport(docData, FocusControl.Initail)
            End If
            Me.hdfDocumentID.Value = docData.DocumentID
            Me.hdfDocumentShopID.Value = docData.DocumentShopID
            CheckDocument = True
        Else
            CheckDocument = False
        End If

    End Function

    ''' <summary>
    ''' Parameters arrive shop first, then document, but LoadDocumentDetail takes document first, so
    ''' callers must keep this order. On success the hidden fields take the loaded IDs. On failure
    ''' they are set to 0, and later links built from them carry 0.
    ''' </summary>
    Function LoadNewDocument(ByVal ShopID As Integer, ByVal DocID As Integer, ByVal oldShopID As Integer, ByVal oldDocID As Integer, ByRef resultText As String) As Boolean
        If objInv.LoadDocumentDetail(DocID, ShopID, False, oldDocID, oldShopID, docData, resultText) Then
            Me.hdfDocumentID.Value = docData.DocumentID
            Me.hdfDocumentShopID.Value = docData.DocumentShopID
            LoadNewDocument = True
        Else
            Me.hdfDocumentID.Value = 0
            Me.hdfDocumentShopID.Value = 0
            LoadNewDocument = False
        End If

    End Function

#End Region

#Region "Button Perform"
    ''' <summary>
    ''' Closes the connection opened in Page_Load, after all handlers and rendering have finished.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        objCnn.Close()
    End Sub

    ''' <summary>
    ''' Checks the chosen day fits the month: 31 with month 2 and a leap year gives DaysInMonth 29,
    ''' so a "does not exist" message is shown and nothing is saved. Otherwise the document is
    ''' reloaded, its date, note and invoice number are saved, and the page redirects to Action=2. A
    ''' failed save shows the reason and re-renders the working document.
    ''' </summary>
    Protected Sub btnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.ServerClick
        'Process Save Document here
        Dim msgAlert As String = ""
        If Me.RdoDocs_DdlDay.SelectedValue > Date.DaysInMonth(Me.RdoDocs_DdlYear.SelectedValue, Me.RdoDocs_DdlMonth.SelectedValue) Then
            Me.msgResponse.Text = "The date " & Me.RdoDocs_DdlDay.SelectedValue & "/" & Me.RdoDocs_DdlMonth.SelectedValue & "/" & Me.RdoDocs_DdlYear.SelectedValue & " does not exist"
            Exit Sub
        End If
        Dim documentDate As New Date(Me.RdoDocs_DdlYear.SelectedValue, Me.RdoDocs_DdlMonth.SelectedValue, Me.RdoDocs_DdlDay.SelectedValue)
        Dim documentID As Integer = 0
        Dim documentShopID As Integer = 0

        ' With no Action or Action=1, the document's identity lives only in the hidden fields.
        ' Other Actions carry it in the query string.
        If Request.QueryString("Action") Is Nothing Or Request.QueryString("Action") = 1 Then
            documentID = hdfDocumentID.Value
            documentShopID = hdfDocumentShopID.Value
        Else
            If Not Request.QueryString("DocumentID") Is Nothing Then
                documentID = Request.QueryString("DocumentID")
            End If
            If Not Request.QueryString("DocumentShopID") Is Nothing Then
                documentShopID = Request.QueryString("DocumentShopID")
            End If
        End If

        ' If the reload fails, the handler ends without setting a message.
        If LoadNewDocument(documentShopID, documentID, 0, 0, msgAlert) Then
            If SaveDocument(documentDate, Me.txtNote.Text, Me.txtInvoice.Text, msgAlert) Then
                Response.Redirect("ReceiveFromTransferWithCostDocument.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
            Else
                Me.msgResponse.Text = msgAlert
                Dim foundDocument As Boolean
                Call CheckDocument(staffID, msgAlert, foundDocument, docData)
                Call DisableButton(docData)
                Call ShowReport(docData, FocusControl.Initail)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses the same document-ID choice as btnSave. A successful cancel leaves this page for
    ''' default.aspx. A failure shows the reason and re-renders the working document.
    ''' </summary>
    Protected Sub btnCancelDocment_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelDocment.ServerClick
        'Process Cancel Document here
        Dim msgAlert As String = ""
        Dim documentID As Integer = 0
        Dim documentShopID As Integer = 0

        If Request.QueryString("Action") Is Nothing Or Request.QueryString("Action") = 1 Then
            documentID = hdfDocumentID.Value
            documentShopID = hdfDocumentShopID.Value
        Else
            If Not Request.QueryString("DocumentID") Is Nothing Then
                documentID = Request.QueryString("DocumentID")
            End If
            If Not Request.QueryString("DocumentShopID") Is Nothing Then
                documentShopID = Request.QueryString("DocumentShopID")
            End If
        End If

        If LoadNewDocument(documentShopID, documentID, 0, 0, msgAlert) Then
            If CancelDocment(docData, msgAlert) Then
                'RedirectPage
                Response.Redirect("../default.aspx?a=1" & "&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&InvenID=" & Request.QueryString("InvenID"))
            Else
                Me.msgResponse.Text = msgAlert
                Dim foundDocument As Boolean
                Call CheckDocument(staffID, msgAlert, foundDocument, docData)
                Call DisableButton(docData)
                Call ShowReport(docData, FocusControl.Initail)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the search window in mode 8, passing the current document and pms_url.
    ''' </summary>
    Protected Sub btnSeachDocument_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSeachDocument.ServerClick
        Dim strJSAccept As String = ""
        strJSAccept = "window.open('SearchTranferOrRequestDocument.aspx?Action=8&RequestFormID=ReceiveFromTransferWithCostDocument&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url & "','_blank','location=1,status=1,scrollbars=1,width=980,height=600')"
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", strJSAccept, True)
    End Sub

    ''' <summary>
    ''' A changed code is treated as a fresh pick: defaults replace whatever was in the amount,
    ''' unit, price and discount boxes.
    ''' </summary>
    Protected Sub txtCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.TextChanged
        InitailMaterialInControl(FocusControl.Code)

    End Sub

    ''' <summary>
    ''' Reads the edit row and either adds a line (Action=2) or updates the line at hdfIndexList
    ''' (Action=3). Other Actions do nothing. Non-numeric boxes count as 0. The discount goes to the
    ''' percent or the amount argument according to ddlDiscount, and the other stays 0. Success
    ''' redirects to Action=2.
    ''' </summary>
    Protected Sub btnSaveMaterial_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMaterial.ServerClick
        Dim resultText As String = ""
        Dim tmpAmount As Decimal = 0
        Dim tmpPrice As Decimal = 0
        Dim tmpDiscount As Decimal = 0
        Dim tmpDiscountPercent As Decimal = 0

        Try
            If IsNumeric(Me.txtAmount.Text) Then
                tmpAmount = Me.txtAmount.Text
            Else

            End If

            If IsNumeric(Me.txtPricePerUnit.Text) Then
                tmpPrice = Me.txtPricePerUnit.Text
            Else

            End If

            If Me.ddlDiscount.SelectedValue = 2 Then
                If IsNumeric(Me.txtDiscount.Text) Then
                    tmpDiscountPercent = Me.txtDiscount.Text
                Else

                End If
            Else
                If IsNumeric(Me.txtDiscount.Text) Then
                    tmpDiscount = Me.txtDiscount.Text
                Else

                End If
            End If

            ' The ThreadAbortException that Response.Redirect raises is also seen by the Catch
            ' below. It is rethrown automatically when the Catch ends, so the redirect still
            ' happens.
            If Request.QueryString("Action") = 2 Then
                ' hdfMaterialID and the unit are whatever UnitName stored during the previous
                ' render.
                If AddMaterialInDocDetial(Me.hdfMaterialID.Value, tmpAmount, Me.ddlUnit.SelectedValue, tmpPrice, tmpDiscount, tmpDiscountPercent, Me.ddlVAT.SelectedValue, resultText) Then
                    Response.Redirect("ReceiveFromTransferWithCostDocument.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                Else
                    Me.msgResponse.Text = resultText
                    Dim foundDocument As Boolean
                    Call CheckDocument(staffID, resultText, foundDocument, docData)
                    Call DisableButton(docData)
                    Call ShowReport(docData, FocusControl.Initail)
                End If

            ElseIf Request.QueryString("Action") = 3 Then
                'UpdateDocDetail Edit
                If UpdateMaterialInDocDetial(Me.hdfIndexList.Value, Me.hdfMaterialID.Value, tmpAmount, Me.ddlUnit.SelectedValue, tmpPrice, tmpDiscount, tmpDiscountPercent, Me.ddlVAT.SelectedValue, resultText) Then
                    Response.Redirect("ReceiveFromTransferWithCostDocument.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                Else
                    Me.msgResponse.Text = resultText
                    Dim foundDocument As Boolean
                    Call CheckDocument(staffID, resultText, foundDocument, docData)
                    Call DisableButton(docData)
                    Call ShowReport(docData, FocusControl.Initail)
                End If

            End If
        Catch ex As Exception
            ' Any conversion or module error ends up as the message text instead of an error page.
            Me.msgResponse.Text = ex.Message
        End Try


    End Sub

    ''' <summary>
    ''' Returns to the plain view, dropping ModeEdit and DocDetailID, so the edit row is no longer
    ''' filled from a line.
    ''' </summary>
    Protected Sub btnCancelMaterial_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelMaterial.ServerClick
        Response.Redirect("ReceiveFromTransferWithCostDocument.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
    End Sub

    ''' <summary>
    ''' Reloads the document with the same ID choice as btnSave. It refuses to approve a document
    ''' with no lines and otherwise approves through ApproveDocument. Success redirects to Action=2.
    ''' Failures raise an alert only, without re-rendering the working document.
    ''' </summary>
    Protected Sub btnAppove_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAppove.ServerClick
        'Process Approve Document here
        Dim msgAlert As String = ""

        Dim documentID As Integer = 0
        Dim documentShopID As Integer = 0

        If Request.QueryString("Action") Is Nothing Or Request.QueryString("Action") = 1 Then
            documentID = hdfDocumentID.Value
            documentShopID = hdfDocumentShopID.Value
        Else
            If Not Request.QueryString("DocumentID") Is Nothing Then
                documentID = Request.QueryString("DocumentID")
            End If
            If Not Request.QueryString("DocumentShopID") Is Nothing Then
                documentShopID = Request.QueryString("DocumentShopID")
            End If
        End If

        If LoadNewDocument(documentShopID, documentID, 0, 0, msgAlert) Then
            If docData.DocDetailList.Count > 0 Then
                If ApproveDocument(docData, msgAlert) Then
                    Response.Redirect("ReceiveFromTransferWithCostDocument.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                Else
                    ClientScript.RegisterStartupScript(Me.GetType(), "myalert", "alert('" & msgAlert & "');", True)
                End If
            Else
                ClientScript.RegisterStartupScript(Me.GetType(), "myalert", "alert('" & msgCheckMaterial & "');", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the checked lines. When several boxes share the name chk, the posted field joins
    ''' their values with commas: "12,15" becomes {12, 15} and "12" becomes {12}. Each piece
    ''' converts to an Integer. Deletion runs only for Action 2 or 3.
    ''' </summary>
    Protected Sub btnDelete_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.ServerClick
        Dim str As String = ""
        Dim materialId() As Integer
        Dim msgAlert As String = ""
        str = Request.Form("chk")
        Dim aryTmp As String = ""

        ' A missing field reads as Nothing, which Visual Basic compares equal to "", so parsing is
        ' skipped and materialId stays Nothing. The IsNot Nothing check below covers that case.
        If str <> "" Then
            aryTmp = str
            If aryTmp.IndexOf(",") >= 0 Then
                Dim tmpMaterial() As String = aryTmp.Split(",")
                materialId = New Integer() {}
                For q As Integer = 0 To tmpMaterial.Length - 1
                    ' Grows the array by one slot per value and fills the new last slot.
                    ReDim Preserve materialId(materialId.Length)
                    materialId(materialId.Length - 1) = tmpMaterial(q)
                Next
            Else
                materialId = New Integer() {}
                ReDim Preserve materialId(materialId.Length)
                materialId(materialId.Length - 1) = aryTmp
            End If

        End If

        If materialId IsNot Nothing AndAlso materialId.Count > 0 Then
            If Request.QueryString("Action") = 2 Then
                If DeleteMaterialInDocDetail(materialId, msgAlert) Then
                    Response.Redirect("ReceiveFromTransferWithCostDocument.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                Else
                    Me.msgResponse.Text = msgAlert
                    Dim foundDocument As Boolean
                    Call CheckDocument(staffID, msgAlert, foundDocument, docData)
                    Call DisableButton(docData)
                    Call ShowReport(docData, FocusControl.Initail)

                End If
            ElseIf Request.QueryString("Action") = 3 Then
                If DeleteMaterialInDocDetail(materialId, msgAlert) Then
                    Response.Redirect("ReceiveFromTransferWithCostDocument.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                Else
                    Me.msgResponse.Text = msgAlert
                    Dim foundDocument As Boolean
                    Call CheckDocument(staffID, msgAlert, foundDocument, docData)
                    Call DisableButton(docData)
                    Call ShowReport(docData, FocusControl.Initail)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the search window in mode 7, the same one a void document opens automatically, but at
    ''' width 1000 instead of 980.
    ''' </summary>
    Protected Sub btnCreateDocument_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCreateDocument.ServerClick
        Dim strJSAccept As String = ""
        strJSAccept = "window.open('SearchTranferOrRequestDocument.aspx?Action=7&RequestFormID=ReceiveFromTransferWithCostDocument&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url & "','_blank','location=1,status=1,scrollbars=1,width=1000,height=600')"
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", strJSAccept, True)
    End Sub

    ''' <summary>
    ''' Opens the report page for the current document in a new window, passing pms_url.
    ''' </summary>
    Protected Sub btnPrint_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.ServerClick
        Dim strJSAccept As String = ""
        strJSAccept = "window.open('Report/CRReportReceiveFromTransferWithCostDocument.aspx?DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url & "','_blank','location=1,status=1,scrollbars=1,width=1000,height=600')"
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", strJSAccept, True)
    End Sub

    ''' <summary>
    ''' The current Action is URL-encoded before being placed in the popup URL. ShowReport's
    ''' selMaterial branch later reads MaterialCode from the query string to fill the edit row.
    ''' </summary>
    Protected Sub btnSearchMaterial_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearchMaterial.ServerClick
        Dim strJSAccept As String = ""
        strJSAccept = "window.open('SearchMaterials.aspx?Action=" & HttpUtility.UrlEncode(Request.QueryString("Action")) & "&RequestFormID=ReceiveFromTransferWithCostDocument&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url & "','_blank','location=1,status=1,scrollbars=1,width=980,height=600')"
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", strJSAccept, True)

    End Sub

    ''' <summary>
    ''' Changing the unit reloads the document and reruns UnitName with the new unit. That puts the
    ''' unit's default price in the price box. Price is passed only as a focus value, and UnitName
    ''' does not move focus. lbTotal is not recomputed here.
    ''' </summary>
    Protected Sub ddlUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlUnit.SelectedIndexChanged
        Dim msgAlert As String = ""
        Dim documentID As Integer = 0
        Dim documentShopID As Integer = 0

        If Request.QueryString("Action") Is Nothing Or Request.QueryString("Action") = 1 Then
            documentID = hdfDocumentID.Value
            documentShopID = hdfDocumentShopID.Value
        Else
            If Not Request.QueryString("DocumentID") Is Nothing Then
                documentID = Request.QueryString("DocumentID")
            End If
            If Not Request.QueryString("DocumentShopID") Is Nothing Then
                documentShopID = Request.QueryString("DocumentShopID")
            End If
        End If

        If LoadNewDocument(documentShopID, documentID, 0, 0, msgAlert) Then
            UnitName(docData, FocusControl.Price, Me.hdfDocDetailID.Value, Me.hdfMaterialID.Value, Me.ddlUnit.SelectedValue, Request.QueryString("DocumentShopID"))
        End If


    End Sub


#End Region


End Class
