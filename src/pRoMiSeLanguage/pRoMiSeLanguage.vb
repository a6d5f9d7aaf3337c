Namespace pRoMiSeLanguage
    Public Class Language_Data
        Public Lang As String
    End Class

    Public Class pRoMiSeLanguage
        'The texts of a page's group in one language, in item order; itemID -1 takes every item of the group.
        Public Shared Function ListLangInfo(pageID As Integer, groupID As Integer, itemID As Integer, langID As Integer, fileName As String) As List(Of Language_Data)
            Dim doc As New Xml.XmlDocument
            doc.Load(fileName)
            Dim xpath As String = String.Format("/Language/Text[@PageID='{0}' and @GroupID='{1}' and @LangID='{2}'{3}]", pageID, groupID, langID,
                                                If(itemID = -1, "", " and @ItemID='" & itemID & "'"))
            Return doc.SelectNodes(xpath).Cast(Of Xml.XmlElement).OrderBy(Function(node) CInt(node.GetAttribute("ItemID"))) _
                .Select(Function(node) New Language_Data With {.Lang = node.InnerText}).ToList
        End Function
    End Class
End Namespace
