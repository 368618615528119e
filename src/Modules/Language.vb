' The texts of the pages in each language, read from a language file such as Resources/Language02.xml.
Namespace pRoMiSeLanguage

    Public Class Language_Data
        Public Lang As String
    End Class

    Public Class pRoMiSeLanguage
        ' The texts of a form's group in a language, in the order of their IDs; textID -1 takes them all.
        Public Shared Function ListLangInfo(ByVal formID As Integer, ByVal groupID As Integer, ByVal textID As Integer, ByVal langID As Integer, ByVal path As String) As List(Of Language_Data)
            Return (From text In XDocument.Load(path).Root.Elements("Text")
                    Where text.@Form = formID AndAlso text.@Group = groupID AndAlso (textID = -1 OrElse text.@ID = textID)
                    Order By CInt(text.@ID)
                    From lang In text.Elements("Lang") Where lang.@ID = langID
                    Select New Language_Data With {.Lang = lang.Value}).ToList()
        End Function
    End Class

End Namespace
