' What the tests share: a browser on the running site that signs in, opens pages and posts them back, and the database with new transfers to receive.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Browser
    Public Const Site As String = "http://127.0.0.1:8080/"
    Public Const Params As String = "&DocumentTypeID=25&TranferDocumentTypeID=3&InvenID=2"
    Private ReadOnly cookies As New CookieContainer
    Public Url, Html As String

    ' A browser signed in through the stand-in sign-in page.
    Public Shared Function SignedIn(Optional ByVal staffID As Integer = 1, Optional ByVal langID As Integer = 2) As Browser
        Return New Browser().Open("login.aspx").PostBack("", "ddlStaff", staffID, "ddlLang", langID, "btnSignIn", "Sign in")
    End Function

    ' The receive page in inventory 2, in English, with the given query before the staff's parameters (staff 1 has role 1, staff 2 role 2).
    Public Function Page(ByVal query As String, Optional ByVal staffID As Integer = 1) As Browser
        Return Open("ReceiveFromTransferWithCostDocument.aspx?" & query & "&LangID=2&StaffID=" & staffID & "&StaffRoleID=" & staffID & Params)
    End Function

    ' Creates a document as a user does: Create document, the new transfer chosen in the list that opens; then the page of the draft it makes.
    Public Function NewDocument(ByVal transferID As Integer) As Browser
        Open(Page("Action=2&DocumentID=0&DocumentShopID=0").PostBack("btnCreateDocument").WindowOpened)
        Return Open(Link(Scalar("SELECT DocumentNumber FROM document WHERE DocumentID=@p0", transferID)))
    End Function

    ' A document made from a new approved transfer and saved: the page of an issued document with two lines.
    Public Function NewIssuedDocument() As Browser
        Return NewDocument(NewApprovedTransfer()).PostBack("btnSave")
    End Function

    Public Function Open(ByVal address As String, Optional ByVal follow As Boolean = True) As Browser
        Return Send(address, Nothing, follow)
    End Function

    ' Posts the page's form back as __doPostBack(target) does, with the named fields set to the values that follow them.
    Public Function PostBack(ByVal target As String, ByVal ParamArray changes() As Object) As Browser
        Dim fields As New List(Of KeyValuePair(Of String, String))
        For Each input As Match In Regex.Matches(Html, "<input[^>]*>")
            Dim type As String = Attribute(input.Value, "type")
            If type = "hidden" OrElse type = "text" Then fields.Add(New KeyValuePair(Of String, String)(Attribute(input.Value, "name"), WebUtility.HtmlDecode(Attribute(input.Value, "value"))))
        Next
        For Each selectList As Match In Regex.Matches(Html, "(?s)<select name=""([^""]*)"".*?</select>")
            fields.Add(New KeyValuePair(Of String, String)(selectList.Groups(1).Value, Selected(selectList.Groups(1).Value)))
        Next
        fields.RemoveAll(Function(field) field.Key = "__EVENTTARGET" OrElse Enumerable.Range(0, changes.Length \ 2).Any(Function(ndx) changes(2 * ndx) = field.Key))
        fields.Add(New KeyValuePair(Of String, String)("__EVENTTARGET", target))
        For ndx As Integer = 0 To changes.Length - 1 Step 2
            fields.Add(New KeyValuePair(Of String, String)(changes(ndx), changes(ndx + 1).ToString()))
        Next
        Return Send(Url, String.Join("&", fields.Select(Function(field) field.Key & "=" & WebUtility.UrlEncode(field.Value))), True)
    End Function

    Private Function Send(ByVal address As String, ByVal body As String, ByVal follow As Boolean) As Browser
        Dim request As HttpWebRequest = WebRequest.Create(New Uri(New Uri(If(Url, Site)), address))
        request.CookieContainer = cookies
        request.AllowAutoRedirect = follow
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Using writer As New IO.StreamWriter(request.GetRequestStream())
                writer.Write(body)
            End Using
        End If
        Using response As HttpWebResponse = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
            Url = New Uri(response.ResponseUri, If(follow, "", response.Headers("Location"))).ToString()
            Html = reader.ReadToEnd()
        End Using
        Return Me
    End Function

    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        Return Regex.Match(tag, "\b" & name & "=""([^""]*)""").Groups(1).Value
    End Function

    ' The text of the element with that id.
    Public Function Text(ByVal id As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(Html, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value).Trim()
    End Function

    ' The value of the text box or hidden field with that name.
    Public Function Value(ByVal name As String) As String
        Return WebUtility.HtmlDecode(Attribute(Regex.Match(Html, "<input[^>]*name=""" & name & """[^>]*>").Value, "value"))
    End Function

    Public Function Selected(ByVal name As String) As String
        Dim list As String = Regex.Match(Html, "(?s)<select name=""" & name & """.*?</select>").Value
        Dim chosen As Match = Regex.Match(list, "selected=""selected"" value=""([^""]*)""")
        Return If(chosen.Success, chosen, Regex.Match(list, "value=""([^""]*)""")).Groups(1).Value
    End Function

    Public Function IsDisabled(ByVal id As String) As Boolean
        Return Regex.Match(Html, "<[^>]*id=""" & id & """[^>]*>").Value.Contains("disabled=""disabled""")
    End Function

    ' The address that the page's script opens in a new window, and the alerts that it shows.
    Public ReadOnly Property WindowOpened As String
        Get
            Return Regex.Match(Html, "window\.open\('([^']*)'").Groups(1).Value
        End Get
    End Property

    Public ReadOnly Property Alerts As String()
        Get
            Return Regex.Matches(Html, "alert\('([^']*)'\)").Cast(Of Match)().Select(Function(found) found.Groups(1).Value).ToArray()
        End Get
    End Property

    ' The addresses of the page's links whose text is the given one.
    Public Function Link(ByVal linkText As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(Html, "href=""([^""]*)""[^>]*>" & Regex.Escape(linkText) & "</a>").Groups(1).Value)
    End Function

    ' The cells of the lines table, a row each.
    Public Function Lines() As String()()
        Return Regex.Matches(Html, "(?s)<tr class=""row[01]"">(.*?)</tr>").Cast(Of Match)().Select(
            Function(row) Regex.Matches(row.Groups(1).Value, "<td[^>]*>(.*?)</td>").Cast(Of Match)().Select(Function(cell) Regex.Replace(cell.Groups(1).Value, "<[^>]*>", "").Trim()).ToArray()).ToArray()
    End Function

    Public Function QueryValue(ByVal name As String) As Integer
        Return Regex.Match(Url, "[?&]" & name & "=(\d+)").Groups(1).Value
    End Function
End Class

Public Module Db
    ' The module as the page makes it, for a staff member in inventory 2, in English.
    Public Function NewModule(ByVal objCnn As MySqlConnection, Optional ByVal staffID As Integer = 1) As POSInventoryPOROModule.POSInventoryPOROModule
        Return New POSInventoryPOROModule.POSInventoryPOROModule(New CDBUtil, objCnn, staffID, 2, 2)
    End Function

    Public Function Connection() As MySqlConnection
        Dim objCnn As New MySqlConnection("server=127.0.0.1;port=3306;database=posinventory;uid=posweb;pwd=posweb;CharSet=utf8")
        objCnn.Open()
        Return objCnn
    End Function

    Public Function Scalar(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Using objCnn As MySqlConnection = Connection()
            Return New CDBUtil().List(sql, objCnn, values).Rows(0)(0)
        End Using
    End Function

    ' A transfer from inventory 1 into inventory 2 with the given status and lines (material, unit, amount, price); returns its DocumentID.
    Public Function NewTransfer(ByVal status As Integer, ByVal ParamArray lines()() As Decimal) As Integer
        Using objCnn As MySqlConnection = Connection()
            Dim objDB As New CDBUtil
            objDB.sqlExecute("INSERT INTO document (ShopID, DocumentTypeID, DocumentNumber, DocumentStatus, DocumentDate, FromInventoryID, ToInventoryID, InsertStaffID) VALUES (1, 3, CONCAT('TRT', UUID_SHORT() MOD 100000000), @p0, CURDATE(), 1, 2, 1)", objCnn, status)
            Dim documentID As Integer = objDB.List("SELECT LAST_INSERT_ID()", objCnn).Rows(0)(0)
            For Each line As Decimal() In lines
                objDB.sqlExecute("INSERT INTO docdetail (DocumentID, ShopID, MaterialID, UnitID, Amount, PricePerUnit) VALUES (@p0, 1, @p1, @p2, @p3, @p4)", objCnn, documentID, line(0), line(1), line(2), line(3))
            Next
            Return documentID
        End Using
    End Function

    ' An approved transfer of 2 kg of coffee beans (VAT type 2) at 350 and 10 kg of sugar (type 0) at 28.
    Public Function NewApprovedTransfer() As Integer
        Return NewTransfer(2, New Decimal() {1, 3, 2, 350}, New Decimal() {2, 3, 10, 28})
    End Function
End Module
