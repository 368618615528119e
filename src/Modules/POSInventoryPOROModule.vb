' The inventory documents of a staff member in an inventory: receive documents made from transfers, their lines, statuses and totals.
Namespace POSInventoryPOROModule

    ''' <summary>
    ''' Stored as the number in document.DocumentStatus, which the SQL here tests by value: saving
    ''' moves 0 to 1, approving moves 1 to 2, and cancelling moves 0 or 1 to -1.
    ''' </summary>
    Public Enum DocumentStatusType
        Void = -1
        Draf = 0
        Issued = 1
        Approved = 2
    End Enum

    ''' <summary>
    ''' Filled from the document type's CanEditDocDetailOnlyAmount column each time
    ''' LoadDocumentDetail reads a document.
    ''' </summary>
    Public Class DocumentTypeProperty_Data
        Public CanEditDocDetailOnlyAmount As Boolean
    End Class

    ''' <summary>
    ''' Totals computed in memory by LoadDocumentDetail from the loaded lines and never read from a
    ''' column. GrandTotal is NetPrice plus TotalVAT.
    ''' </summary>
    Public Class DocSummary_Data
        Public SubTotal, Discount, NetPrice, TotalVAT, GrandTotal As Decimal
    End Class

    ''' <summary>
    ''' One docdetail row. As CalculateLine writes it, DiscountAmount and DiscountPercent keep what
    ''' was entered, with at most one of them non-zero. MaterialDiscount holds the resulting money
    ''' discount that the net price subtracts.
    ''' </summary>
    Public Class DocDetail_Data
        Public DocDetailID, MaterialID, UnitID, MaterialVATType As Integer
        Public MaterialCode, MaterialName, UnitName As String
        Public Amount, PricePerUnit, DiscountAmount, DiscountPercent, MaterialDiscount, MaterialNetPrice, MaterialVAT As Decimal
    End Class

    Public Class Document_Data
        Public DocumentID, DocumentShopID, DocumentTypeID As Integer
        ''' <summary>
        ''' A new Document_Data reads as Void, so the empty document given back when no working
        ''' document exists fails the Issued check of ChangeLines.
        ''' </summary>
        Public DocumentStatus As Integer = DocumentStatusType.Void
        Public DocumentTypeName, DocumentNumber, DocumentRefNumber, DocumentNote As String
        Public DocumentDate As Date
        Public DocumentFromInventoryID, DocumentToInventoryID As Integer
        Public InsertStaffID, UpdateStaffID, ApproveDocStaffID, CancelStaffID As Integer
        ''' <summary>
        ''' These three are created with each Document_Data, so LoadDocumentDetail sets the
        ''' property, appends lines and fills the totals on objects that already exist.
        ''' </summary>
        Public DocumentTypeProperty As New DocumentTypeProperty_Data
        Public DocDetailList As New List(Of DocDetail_Data)
        Public DocSummary As New DocSummary_Data
    End Class

    ''' <summary>
    ''' One materials row found by code. Its MaterialTaxType is passed on as the VAT type of a new
    ''' line.
    ''' </summary>
    Public Class ListMaterialDetail_Data
        Public MaterialID, MaterialTaxType As Integer
        Public MaterialName As String
        Public AddAmount As Decimal
    End Class

    ''' <summary>
    ''' One of a material's units from materialunit joined to unit. DefaultPrice is its CostPrice.
    ''' </summary>
    Public Class MaterialUnitForDocDetail_Data
        Public UnitLargeID As Integer
        Public UnitLargeName As String
        Public DefaultPrice As Decimal
        Public IsDefault As Boolean
    End Class

    ''' <summary>
    ''' An inventory as listed by ListInventoryName, copied from Shop_Data's ProductLevelID and
    ''' ProductLevelName.
    ''' </summary>
    Public Class ListInventory_Data
        Public InventoryID As Integer
        Public InventoryName As String
    End Class

    ''' <summary>
    ''' Every query runs on the connection given to the constructor, which lets LAST_INSERT_ID see
    ''' the insert made just before it. staffID is written as the acting staff member into
    ''' InsertStaffID, UpdateStaffID, ApproveStaffID, CancelStaffID and CurrentAccessStaffID.
    ''' </summary>
    Public Class POSInventoryPOROModule
        Private objDB As CDBUtil
        Private objCnn As MySqlConnection
        Private staffID, inventoryID As Integer
        Private vatPercent As Decimal
        ''' <summary>
        ''' Set only in the constructor from the staff member's role. With no staffs row for the ID,
        ''' all three stay False.
        ''' </summary>
        Public ReadOnly StaffCanPODocument, StaffCanApproveDocument, StaffCanCancelDocument As Boolean

        Public Sub New(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByVal inventoryID As Integer, ByVal langID As Integer)
            Me.objDB = objDB
            Me.objCnn = objCnn
            Me.staffID = staffID
            Me.inventoryID = inventoryID
            Dim rights As DataTable = objDB.List("SELECT r.CanCreateDocument, r.CanApproveDocument, r.CanCancelDocument FROM staffs s JOIN staffrole r ON r.StaffRoleID=s.StaffRoleID WHERE s.StaffID=@p0", objCnn, staffID)
            If rights.Rows.Count > 0 Then
                StaffCanPODocument = rights.Rows(0)("CanCreateDocument")
                StaffCanApproveDocument = rights.Rows(0)("CanApproveDocument")
                StaffCanCancelDocument = rights.Rows(0)("CanCancelDocument")
            End If
            ' The VATPercent setting row must exist. Its first value becomes the rate that
            ' CalculateLine applies to VAT type 2 lines for the life of this object.
            vatPercent = objDB.List("SELECT SettingValue FROM setting WHERE SettingName='VATPercent'", objCnn).Rows(0)(0)
        End Sub

#Region "Documents"
        ' The newest draft or issued document of the type that the staff member made in this inventory; with none, an empty (Void) one.
        Public Function SearchWorkingDocumentForThisStaff(ByVal workStaffID As Integer, ByVal documentTypeID As Integer, ByRef foundDocument As Boolean, ByRef docData As Document_Data, ByRef resultText As String) As Boolean
            ' Only status 0 or 1 counts as working, and ShopID is matched against the
            ' constructor's inventory. Of several matches, the highest DocumentID wins.
            Dim found As DataTable = objDB.List("SELECT DocumentID, ShopID FROM document WHERE InsertStaffID=@p0 AND DocumentTypeID=@p1 AND ShopID=@p2 AND DocumentStatus IN (0, 1) ORDER BY DocumentID DESC LIMIT 1", objCnn, workStaffID, documentTypeID, inventoryID)
            foundDocument = found.Rows.Count > 0
            If Not foundDocument Then
                ' foundDocument tells the caller which case happened, since the result is True in
                ' both.
                docData = New Document_Data
                Return True
            End If
            ' Loading through LoadDocumentDetail also records this object's staff member as
            ' holding the document.
            Return LoadDocumentDetail(found.Rows(0)("DocumentID"), found.Rows(0)("ShopID"), False, 0, 0, docData, resultText)
        End Function

        ' The document's header, lines and totals; it is marked as held open by this staff member.
        Public Function LoadDocumentDetail(ByVal documentID As Integer, ByVal shopID As Integer, ByVal isOldDocument As Boolean, ByVal oldDocumentID As Integer, ByVal oldShopID As Integer, ByRef docData As Document_Data, ByRef resultText As String) As Boolean
            ' Because of the join with documenttype, a document whose type row is missing is also
            ' reported as not found.
            Dim head As DataTable = objDB.List("SELECT d.*, t.DocumentTypeName, t.CanEditDocDetailOnlyAmount FROM document d JOIN documenttype t ON t.DocumentTypeID=d.DocumentTypeID WHERE d.DocumentID=@p0 AND d.ShopID=@p1", objCnn, documentID, shopID)
            If head.Rows.Count = 0 Then
                resultText = "Document " & documentID & " is not found"
                Return False
            End If
            ' The holder is recorded on every load, including the reload after each save, approve,
            ' cancel or line change.
            objDB.sqlExecute("UPDATE document SET CurrentAccessStaffID=@p0 WHERE DocumentID=@p1", objCnn, staffID, documentID)
            Dim row As DataRow = head.Rows(0)
            ' A new object replaces whatever the caller passed by reference. Its lists start
            ' empty, so reloading never doubles the lines.
            docData = New Document_Data With {.DocumentID = documentID, .DocumentShopID = shopID, .DocumentTypeID = row("DocumentTypeID"),
                .DocumentStatus = row("DocumentStatus"), .DocumentTypeName = row("DocumentTypeName"), .DocumentNumber = row("DocumentNumber"),
                .DocumentRefNumber = row("DocumentRefNumber"), .DocumentNote = row("DocumentNote"), .DocumentDate = row("DocumentDate"),
                .DocumentFromInventoryID = row("FromInventoryID"), .DocumentToInventoryID = row("ToInventoryID"),
                .InsertStaffID = row("InsertStaffID"), .UpdateStaffID = row("UpdateStaffID"), .ApproveDocStaffID = row("ApproveStaffID"), .CancelStaffID = row("CancelStaffID")}
            docData.DocumentTypeProperty.CanEditDocDetailOnlyAmount = row("CanEditDocDetailOnlyAmount")
            ' Lines come in DocDetailID order, and the indexList of UpdateDocDetailForRODocument
            ' is a position in this list.
            For Each line As DataRow In objDB.List("SELECT l.*, m.MaterialCode, m.MaterialName, u.UnitName FROM docdetail l JOIN materials m ON m.MaterialID=l.MaterialID JOIN unit u ON u.UnitID=l.UnitID WHERE l.DocumentID=@p0 AND l.ShopID=@p1 ORDER BY l.DocDetailID", objCnn, documentID, shopID).Rows
                docData.DocDetailList.Add(New DocDetail_Data With {.DocDetailID = line("DocDetailID"), .MaterialID = line("MaterialID"), .MaterialCode = line("MaterialCode"),
                    .MaterialName = line("MaterialName"), .UnitID = line("UnitID"), .UnitName = line("UnitName"), .Amount = line("Amount"), .PricePerUnit = line("PricePerUnit"),
                    .DiscountAmount = line("DiscountAmount"), .DiscountPercent = line("DiscountPercent"), .MaterialDiscount = line("MaterialDiscount"),
                    .MaterialNetPrice = line("MaterialNetPrice"), .MaterialVAT = line("MaterialVAT"), .MaterialVATType = line("MaterialVATType")})
            Next
            With docData.DocSummary
                ' For lines of 10 x 25 with a discount of 25 and 2 x 50 with none, SubTotal is
                ' 350, Discount is 25 and NetPrice is 325 when the stored net prices came from
                ' CalculateLine.
                .SubTotal = docData.DocDetailList.Sum(Function(line) line.Amount * line.PricePerUnit)
                .Discount = docData.DocDetailList.Sum(Function(line) line.MaterialDiscount)
                .NetPrice = docData.DocDetailList.Sum(Function(line) line.MaterialNetPrice)
                .TotalVAT = docData.DocDetailList.Sum(Function(line) line.MaterialVAT)
                ' GrandTotal is derived from the two sums above, so it must stay after them.
                .GrandTotal = .NetPrice + .TotalVAT
            End With
            Return True
        End Function

        ' A draft receive document in the receiving inventory with the lines of an approved transfer that no other document receives,
        ' each with its material's VAT type.
        Public Function NewRODocumentFromTransfer(ByVal documentTypeID As Integer, ByVal refDocumentID As Integer, ByVal refDocumentShopID As Integer, ByVal refDocumentStatus As Integer, ByVal toInventoryID As Integer, ByVal fromInvID As Integer, ByRef docData As Document_Data, ByRef resultText As String) As Boolean
            ' The transfer is loaded first so that its status and lines can be checked. The load
            ' also marks the transfer as held by this staff member.
            Dim transfer As Document_Data = Nothing
            If Not LoadDocumentDetail(refDocumentID, refDocumentShopID, False, 0, 0, transfer, resultText) Then Return False
            If transfer.DocumentStatus <> DocumentStatusType.Approved Then
                resultText = "Transfer document " & transfer.DocumentNumber & " is not approved: it cannot be received"
                Return False
            End If
            ' Any non-void document whose DocumentRefID and DocumentRefShopID point at the
            ' transfer blocks a second receipt. Cancelling that receive document frees the
            ' transfer again.
            If objDB.List("SELECT COUNT(*) FROM document WHERE DocumentRefID=@p0 AND DocumentRefShopID=@p1 AND DocumentStatus<>-1", objCnn, refDocumentID, refDocumentShopID).Rows(0)(0) > 0 Then
                resultText = "Transfer document " & transfer.DocumentNumber & " is already received by another document"
                Return False
            End If
            ' One INSERT ... SELECT from documenttype builds the number from four parts:
            ' DocumentTypeHeader, the current two-digit year and month, a dash, and the count of
            ' that type's documents in the receiving shop plus one, padded to four digits, so six
            ' existing give 0007. @p0 serves as both ShopID and ToInventoryID.
            objDB.sqlExecute("INSERT INTO document (ShopID, DocumentTypeID, DocumentNumber, DocumentStatus, DocumentDate, DocumentRefID, DocumentRefShopID, DocumentRefNumber, FromInventoryID, ToInventoryID, InsertStaffID, InsertDate) " &
                "SELECT @p0, @p1, CONCAT(DocumentTypeHeader, DATE_FORMAT(NOW(), '%y%m'), '-', LPAD((SELECT COUNT(*) + 1 FROM document WHERE DocumentTypeID=@p1 AND ShopID=@p0), 4, '0')), 0, CURDATE(), @p2, @p3, @p4, @p5, @p0, @p6, NOW() FROM documenttype WHERE DocumentTypeID=@p1",
                objCnn, toInventoryID, documentTypeID, refDocumentID, refDocumentShopID, transfer.DocumentNumber, fromInvID, staffID)
            ' LAST_INSERT_ID is kept per connection by MySQL, so it must run on objCnn right after
            ' the insert.
            docData = New Document_Data With {.DocumentID = objDB.List("SELECT LAST_INSERT_ID()", objCnn).Rows(0)(0), .DocumentShopID = toInventoryID}
            Dim material As New List(Of ListMaterialDetail_Data)
            For Each line As DocDetail_Data In transfer.DocDetailList
                ' The VAT type comes from the first material found by the transfer line's code.
                Material_GetMaterialByCode(line.MaterialCode, docData, material, resultText)
                ' Each line keeps the transfer's amount, price and unit with no discount, and is
                ' saved with DocDetailID 0 as a new row.
                SaveLine(docData, 0, line.MaterialID, line.UnitID, CalculateLine(line.Amount, line.PricePerUnit, 0, False, material(0).MaterialTaxType))
            Next
            ' The reload fills the header, lines and totals from what was just written.
            Return LoadDocumentDetail(docData.DocumentID, docData.DocumentShopID, False, 0, 0, docData, resultText)
        End Function

        ' Date, note and invoice number (kept as the ref. number); a draft becomes issued.
        Public Function SaveROFromTransferDocumentDataIntoDB(ByRef docData As Document_Data, ByVal documentDate As Date, ByVal note As String, ByVal invoiceNo As String, ByRef resultText As String) As Boolean
            ' Parameters after @p2 follow the order of the trailing values: @p3 is the date, @p4
            ' the note and @p5 the invoice number. The status list 0, 1 lets an issued document be
            ' saved again and stay issued.
            Return UpdateDocument(docData, "DocumentStatus=1, DocumentDate=@p3, DocumentNote=@p4, DocumentRefNumber=@p5, UpdateStaffID=@p2, UpdateDate=NOW()", "0, 1",
                "Only a draft or issued document can be saved", resultText, documentDate, note, invoiceNo)
        End Function

        ' A document dated after today cannot be approved; otherwise it is approved on its own date.
        Public Function Document_CheckValidDateForApproveDocument(ByVal docData As Document_Data, ByRef newDocumentDate As Date, ByRef resultText As String) As Boolean
            ' Only the date parts are compared, so a document dated today at any hour passes and
            ' one dated tomorrow fails.
            If docData.DocumentDate.Date > Date.Today Then
                resultText = "The document date " & docData.DocumentDate.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture) & " is after today: it cannot be approved yet"
                Return False
            End If
            ' newDocumentDate is left untouched when the date is refused.
            newDocumentDate = docData.DocumentDate
            Return True
        End Function

        Public Function ApproveROFromTransferDocumentData(ByRef docData As Document_Data, ByVal approveDate As Date, ByRef resultText As String) As Boolean
            Return UpdateDocument(docData, "DocumentStatus=2, DocumentDate=@p3, ApproveDate=@p3, ApproveStaffID=@p2", "1",
                "Only an issued document can be approved", resultText, approveDate)
        End Function

        Public Function CancelDocument(ByRef docData As Document_Data, ByRef resultText As String) As Boolean
            Return UpdateDocument(docData, "DocumentStatus=-1, CancelStaffID=@p2, CancelDate=NOW()", "0, 1",
                "Only a draft or issued document can be cancelled", resultText)
        End Function

        ' Sets the document's columns (@p0 its ID, @p1 its shop, @p2 this staff member, then the values) where its status is one of those given, and reloads it.
        Private Function UpdateDocument(ByRef docData As Document_Data, ByVal setColumns As String, ByVal statuses As String, ByVal refusal As String, ByRef resultText As String, ByVal ParamArray values() As Object) As Boolean
            ' The status test sits in the UPDATE's WHERE, so the check and the change are one
            ' statement, and zero rows means the document is absent or in another status.
            ' setColumns and statuses are spliced into the SQL text, so they must be the literal
            ' lists the callers here pass; values go through parameters from @p3 up.
            If objDB.sqlExecute("UPDATE document SET " & setColumns & " WHERE DocumentID=@p0 AND ShopID=@p1 AND DocumentStatus IN (" & statuses & ")", objCnn,
                                New Object() {docData.DocumentID, docData.DocumentShopID, staffID}.Concat(values).ToArray()) = 0 Then
                resultText = refusal
                Return False
            End If
            ' Reloading replaces docData, so the caller sees the new status and the recomputed
            ' totals.
            Return LoadDocumentDetail(docData.DocumentID, docData.DocumentShopID, False, 0, 0, docData, resultText)
        End Function

        ''' <summary>
        ''' The list is every inventory that GetInventoryView returns, in InventoryID order. The
        ''' result is True even when the list is empty.
        ''' </summary>
        Public Function ListInventoryName(ByVal staffRoleID As Integer, ByVal documentTypeID As Integer, ByRef objTOList As List(Of ListInventory_Data), ByRef resultText As String) As Boolean
            objTOList = (From shop In Shops.GetInventoryView(objDB, objCnn, inventoryID, staffRoleID)
                         Select New ListInventory_Data With {.InventoryID = shop.ProductLevelID, .InventoryName = shop.ProductLevelName}).ToList()
            Return True
        End Function
#End Region

#Region "Lines"
        ''' <summary>
        ''' list is replaced by every materials row with that code, and the result says whether
        ''' there was at least one.
        ''' </summary>
        Public Function Material_GetMaterialByCode(ByVal materialCode As String, ByVal docData As Document_Data, ByRef list As List(Of ListMaterialDetail_Data), ByRef resultText As String) As Boolean
            list = (From row In objDB.List("SELECT MaterialID, MaterialName, MaterialTaxType, AddAmount FROM materials WHERE MaterialCode=@p0", objCnn, materialCode).Rows.Cast(Of DataRow)()
                    Select New ListMaterialDetail_Data With {.MaterialID = row("MaterialID"), .MaterialName = row("MaterialName"), .MaterialTaxType = row("MaterialTaxType"), .AddAmount = row("AddAmount")}).ToList()
            Return list.Count > 0
        End Function

        ' The material's units, each with its cost price, and which one is its default.
        Public Function GetMaterialUnitNameForAddUpdateDocDetail(ByVal docData As Document_Data, ByVal docDetailID As Integer, ByVal materialID As Integer, ByVal isSmallUnit As Boolean, ByVal shopID As Integer) As List(Of MaterialUnitForDocDetail_Data)
            Return (From row In objDB.List("SELECT u.UnitID, u.UnitName, mu.CostPrice, mu.IsDefault FROM materialunit mu JOIN unit u ON u.UnitID=mu.UnitID WHERE mu.MaterialID=@p0 ORDER BY u.UnitID", objCnn, materialID).Rows.Cast(Of DataRow)()
                    Select New MaterialUnitForDocDetail_Data With {.UnitLargeID = row("UnitID"), .UnitLargeName = row("UnitName"), .DefaultPrice = row("CostPrice"), .IsDefault = row("IsDefault")}).ToList()
        End Function

        ' What the line comes to: its net price, with the VAT added for VAT type 2.
        Public Function CalculateMaterialTotalPrice(ByVal amount As Decimal, ByVal price As Decimal, ByVal discount As Decimal, ByVal isPercent As Boolean, ByVal vatType As Integer) As Decimal
            ' Example: 10 x 25 with a 10 percent discount gives a discount of 25.00 and a net
            ' price of 225. With VAT type 2 and a VATPercent of 7, the VAT is 15.75, so 240.75 is
            ' returned.
            Dim line As DocDetail_Data = CalculateLine(amount, price, discount, isPercent, vatType)
            Return line.MaterialNetPrice + line.MaterialVAT
        End Function

        ''' <summary>
        ''' The copy into document is needed because a Visual Basic lambda may not capture a ByRef
        ''' parameter. A positive discountPercent wins and discountAmount is then ignored; otherwise
        ''' discountAmount is taken as money.
        ''' </summary>
        Public Function AddDocDetailForRODocument(ByRef docData As Document_Data, ByVal materialID As Integer, ByVal amount As Decimal, ByVal unitID As Integer, ByVal price As Decimal, ByVal discountAmount As Decimal, ByVal discountPercent As Decimal, ByVal vatType As Integer, ByRef resultText As String) As Boolean
            Dim document As Document_Data = docData
            Return ChangeLines(docData, resultText, Sub() SaveLine(document, 0, materialID, unitID, CalculateLine(amount, price, If(discountPercent > 0, discountPercent, discountAmount), discountPercent > 0, vatType)))
        End Function

        ''' <summary>
        ''' indexList picks the line by its position in the DocDetailList as last loaded. That
        ''' line's DocDetailID makes SaveLine replace the row in place.
        ''' </summary>
        Public Function UpdateDocDetailForRODocument(ByRef docData As Document_Data, ByVal indexList As Integer, ByVal materialID As Integer, ByVal amount As Decimal, ByVal unitID As Integer, ByVal price As Decimal, ByVal discountAmount As Decimal, ByVal discountPercent As Decimal, ByVal vatType As Integer, ByRef resultText As String) As Boolean
            Dim document As Document_Data = docData
            Return ChangeLines(docData, resultText, Sub() SaveLine(document, document.DocDetailList(indexList).DocDetailID, materialID, unitID, CalculateLine(amount, price, If(discountPercent > 0, discountPercent, discountAmount), discountPercent > 0, vatType)))
        End Function

        ''' <summary>
        ''' Each delete is limited to this document and shop, so an ID from another document removes
        ''' nothing.
        ''' </summary>
        Public Function DeleteDocDetail(ByVal docDetailIDs() As Integer, ByRef docData As Document_Data, ByRef resultText As String) As Boolean
            Dim document As Document_Data = docData
            Return ChangeLines(docData, resultText, Sub()
                                                        For Each docDetailID As Integer In docDetailIDs
                                                            objDB.sqlExecute("DELETE FROM docdetail WHERE DocDetailID=@p0 AND DocumentID=@p1 AND ShopID=@p2", objCnn, docDetailID, document.DocumentID, document.DocumentShopID)
                                                        Next
                                                    End Sub)
        End Function

        ' Lines change only on an issued document; then the updating staff member is stored and the document reloaded.
        Private Function ChangeLines(ByRef docData As Document_Data, ByRef resultText As String, ByVal change As Action) As Boolean
            Const refusal As String = "Only the lines of an issued document can be changed"
            ' The status tested is the one in docData as last loaded, checked before any row is
            ' touched.
            If docData.DocumentStatus <> DocumentStatusType.Issued Then
                resultText = refusal
                Return False
            End If
            ' After the change, UpdateDocument stamps UpdateStaffID and UpdateDate and reloads, so
            ' the summary reflects the new lines.
            change()
            Return UpdateDocument(docData, "UpdateStaffID=@p2, UpdateDate=NOW()", "1", refusal, resultText)
        End Function

        ' The discount (an amount, or a percent of amount x price), the net price and the VAT (for VAT type 2 only) of a line.
        Private Function CalculateLine(ByVal amount As Decimal, ByVal price As Decimal, ByVal discount As Decimal, ByVal isPercent As Boolean, ByVal vatType As Integer) As DocDetail_Data
            ' isPercent decides how discount is used. As a percent, it is taken of amount x price
            ' and rounded to 2 places; as money, it is used as given. Example: 4 x 12.50 at 10
            ' percent gives a discount of 5.00.
            Dim line As New DocDetail_Data With {.Amount = amount, .PricePerUnit = price, .MaterialVATType = vatType,
                .DiscountAmount = If(isPercent, 0, discount), .DiscountPercent = If(isPercent, discount, 0),
                .MaterialDiscount = If(isPercent, Math.Round(amount * price * discount / 100, 2), discount)}
            ' The net price is not rounded again: with the 4 x 12.50 example it is 45.00.
            line.MaterialNetPrice = amount * price - line.MaterialDiscount
            ' Any other VAT type leaves MaterialVAT at 0, so such lines add nothing to TotalVAT.
            If vatType = 2 Then line.MaterialVAT = Math.Round(line.MaterialNetPrice * vatPercent / 100, 2)
            Return line
        End Function

        ' Stores a line of the document: a new one for docDetailID 0.
        Private Sub SaveLine(ByVal docData As Document_Data, ByVal docDetailID As Integer, ByVal materialID As Integer, ByVal unitID As Integer, ByVal line As DocDetail_Data)
            ' MySQL's REPLACE deletes any row with the same key before inserting, so an update
            ' rewrites every listed column. @p0 to @p12 follow the order of the arguments.
            objDB.sqlExecute("REPLACE INTO docdetail (DocDetailID, DocumentID, ShopID, MaterialID, UnitID, Amount, PricePerUnit, DiscountAmount, DiscountPercent, MaterialDiscount, MaterialNetPrice, MaterialVAT, MaterialVATType) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12)",
                objCnn, docDetailID, docData.DocumentID, docData.DocumentShopID, materialID, unitID, line.Amount, line.PricePerUnit, line.DiscountAmount, line.DiscountPercent,
                line.MaterialDiscount, line.MaterialNetPrice, line.MaterialVAT, line.MaterialVATType)
        End Sub
#End Region

    End Class

End Namespace
