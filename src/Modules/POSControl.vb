' The database helpers of the POS pages: the connection of Web.config, parameterised queries and the number formats.
Namespace POSMySQL.POSControl

    Public Class CDBUtil
        ' An open connection through the "POS" connection string of Web.config.
        Public Function EstablishConnection() As MySqlConnection
            Dim objCnn As New MySqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("POS").ConnectionString)
            objCnn.Open()
            Return objCnn
        End Function

        ' The rows of a query whose values stand as @p0, @p1, ... in the order given.
        Public Function List(ByVal sql As String, ByVal objCnn As MySqlConnection, ByVal ParamArray values() As Object) As DataTable
            Dim table As New DataTable
            Using adapter As New MySqlDataAdapter(NewCommand(sql, objCnn, values))
                adapter.Fill(table)
            End Using
            Return table
        End Function

        ' Runs a statement whose values stand as @p0, @p1, ...; returns the count of rows it found.
        Public Function sqlExecute(ByVal sql As String, ByVal objCnn As MySqlConnection, ByVal ParamArray values() As Object) As Integer
            Return NewCommand(sql, objCnn, values).ExecuteNonQuery()
        End Function

        Private Function NewCommand(ByVal sql As String, ByVal objCnn As MySqlConnection, ByVal values() As Object) As MySqlCommand
            Dim command As New MySqlCommand(sql, objCnn)
            For ndx As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & ndx, values(ndx))
            Next
            Return command
        End Function
    End Class

    Public Class FormatClass
        Public CurrencyFormat As String = ""
        Public MaterialQtyFormat As String = ""
    End Class

    Public Class UtilityFunction
        ' Fills the number formats of a language from its row in the language table.
        Public Sub FormatParam(ByVal formatObject As FormatClass, ByVal langID As Integer, ByVal objCnn As MySqlConnection)
            Dim table As DataTable = New CDBUtil().List("SELECT CurrencyFormat, MaterialQtyFormat FROM language WHERE LangID=@p0", objCnn, langID)
            If table.Rows.Count > 0 Then
                formatObject.CurrencyFormat = table.Rows(0)("CurrencyFormat")
                formatObject.MaterialQtyFormat = table.Rows(0)("MaterialQtyFormat")
            End If
        End Sub
    End Class

End Namespace
