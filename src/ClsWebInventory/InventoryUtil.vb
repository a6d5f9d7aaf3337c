Namespace ClsWebInventory
    Public Class InventoryUtil
        ''' <summary>
        ''' REPLACE INTO overwrites a row that has the same unique key, so when PropertyName is the
        ''' table's key, repeated saves keep a single InventoryPhysicalPath row.
        ''' </summary>
        Public Shared Sub SaveInventoryPhysicalPath(objDB As POSMySQL.POSControl.CDBUtil, objCnn As MySqlConnection, physicalPath As String)
            objDB.Execute("REPLACE INTO programproperty (PropertyName, PropertyValue) VALUES ('InventoryPhysicalPath', @p0)", objCnn, physicalPath)
        End Sub

        ''' <summary>
        ''' An index past the end of the list returns defaultText. For example, index 3 of a
        ''' two-item list gives defaultText.
        ''' </summary>
        Public Shared Function GetLangText(langList As List(Of pRoMiSeLanguage.Language_Data), index As Integer, defaultText As String) As String
            If index < langList.Count Then
                Return langList(index).Lang
            End If
            Return defaultText
        End Function
    End Class
End Namespace
