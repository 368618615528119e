' The shared parts of the inventory pages: buttons, document statuses, inventories, date lists and staff.
Namespace ClsWebInventory

    Public Class ListItem_Data
        Public Value As Integer
        Public Text As String
    End Class

    Public Class DropDownListDate_Data
        Inherits ListItem_Data
    End Class

    Public Class Shop_Data
        Public ProductLevelID As Integer
        Public ProductLevelName As String
    End Class

    Public Class Staff_Data
        Public StaffFirstName As String
        Public StaffLastName As String
    End Class

    Public Class Documents
        ' The button is disabled once clicked, so that its postback is sent once.
        Public Shared Sub ClickOnceButton(ByVal page As Page, ByVal button As HtmlControls.HtmlControl)
            button.Attributes("onclick") = "this.disabled=true;"
        End Sub

        ' The names of the document statuses in a language (1 Thai, else English).
        Public Shared Function Status(ByVal langID As Integer) As List(Of ListItem_Data)
            Dim names()() As String = {New String() {"ร่าง", "Draft"}, New String() {"ออกเอกสารแล้ว", "Issued"}, New String() {"อนุมัติแล้ว", "Approved"}}
            Return names.Select(Function(name, ndx) New ListItem_Data With {.Value = ndx, .Text = name(If(langID = 1, 0, 1))}).ToList()
        End Function
    End Class

    Public Class Shops
        ' The inventories that a staff role works in.
        Public Shared Function InventoryDefault(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByRef listInv As List(Of Shop_Data), ByRef resultText As String) As Boolean
            listInv = GetInventoryView(objDB, objCnn, 0, staffRoleID)
            Return listInv.Count > 0
        End Function

        Public Shared Function GetInventoryView(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal inventoryID As Integer, ByVal staffRoleID As Integer) As List(Of Shop_Data)
            Return (From row In objDB.List("SELECT InventoryID, InventoryName FROM inventory ORDER BY InventoryID", objCnn).Rows.Cast(Of DataRow)()
                    Select New Shop_Data With {.ProductLevelID = row("InventoryID"), .ProductLevelName = row("InventoryName")}).ToList()
        End Function

        ' Frees the documents of a type that a staff member holds open (staff 0: whoever holds them).
        Public Shared Sub ClearCurrentStaffAccessDocument(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByVal documentTypeID As Integer)
            objDB.sqlExecute("UPDATE document SET CurrentAccessStaffID=0 WHERE DocumentTypeID=@p0 AND (@p1=0 OR CurrentAccessStaffID=@p1)", objCnn, documentTypeID, staffID)
        End Sub

        Public Class DropDownListDate
            ' This year with the given count of years before and after it.
            Public Shared Function Year(ByVal langID As Integer, ByVal count As Integer) As List(Of DropDownListDate_Data)
                Return Items(Enumerable.Range(Now.Year - count, 2 * count + 1), Function(value) value.ToString())
            End Function

            ' The month names in a language (1 Thai, written here since Mono's th-TH culture has none, else English).
            Public Shared Function Month(ByVal langID As Integer) As List(Of DropDownListDate_Data)
                Dim thaiNames() As String = {"มกราคม", "กุมภาพันธ์", "มีนาคม", "เมษายน", "พฤษภาคม", "มิถุนายน", "กรกฎาคม", "สิงหาคม", "กันยายน", "ตุลาคม", "พฤศจิกายน", "ธันวาคม"}
                Dim names As DateTimeFormatInfo = New CultureInfo("en-US").DateTimeFormat
                Return Items(Enumerable.Range(1, 12), Function(value) If(langID = 1, thaiNames(value - 1), names.GetMonthName(value)))
            End Function

            Public Shared Function Day(ByVal langID As Integer) As List(Of DropDownListDate_Data)
                Return Items(Enumerable.Range(1, 31), Function(value) value.ToString())
            End Function

            Private Shared Function Items(ByVal values As IEnumerable(Of Integer), ByVal text As Func(Of Integer, String)) As List(Of DropDownListDate_Data)
                Return values.Select(Function(value) New DropDownListDate_Data With {.Value = value, .Text = text(value)}).ToList()
            End Function
        End Class
    End Class

    Public Class Staffs
        Public Shared Function StaffInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByRef objSource As Staff_Data, ByRef resultText As String) As Boolean
            Dim table As DataTable = objDB.List("SELECT StaffFirstName, StaffLastName FROM staffs WHERE StaffID=@p0", objCnn, staffID)
            If table.Rows.Count = 0 Then
                resultText = "No staff " & staffID
                Return False
            End If
            objSource = New Staff_Data With {.StaffFirstName = table.Rows(0)("StaffFirstName"), .StaffLastName = table.Rows(0)("StaffLastName")}
            Return True
        End Function
    End Class

End Namespace
