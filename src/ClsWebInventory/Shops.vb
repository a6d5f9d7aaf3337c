Namespace ClsWebInventory
    Public Class Shop_Data
        Public ShopID As Integer
        Public ShopName As String
    End Class

    Public Class PropertyValue_Data
        Public HasTemplateFeature As Integer
        Public HasPrefinishFeature As Integer
        Public ReceiveFromPage As Integer
    End Class

    Public Class Shops
        'Fills the list with the inventories the staff role may use, and shopPermission with their ids.
        Public Shared Sub InventoryDefault(objDB As POSMySQL.POSControl.CDBUtil, objCnn As MySqlConnection, staffRoleID As Integer, shopList As List(Of Shop_Data), ByRef shopPermission As String)
            ' Only inventories linked to the role through staffroleinventory are read, in
            ' inventory id order.
            Dim dt As DataTable = objDB.List("SELECT i.InventoryID, i.InventoryName FROM inventory i INNER JOIN staffroleinventory r ON r.InventoryID = i.InventoryID" &
                                             " WHERE r.StaffRoleID = @p0 ORDER BY i.InventoryID", objCnn, staffRoleID)
            ' The caller's list is cleared first, so afterwards it holds only this role's
            ' inventories.
            shopList.Clear()
            For Each row As DataRow In dt.Rows
                shopList.Add(New Shop_Data With {.ShopID = row("InventoryID"), .ShopName = row("InventoryName")})
            Next
            ' The ids are joined in list order; for example, inventories 1, 2 and 5 give "1,2,5".
            shopPermission = String.Join(",", shopList.Select(Function(s) s.ShopID))
        End Sub

        Public Shared Function GetPropertyValue(objDB As POSMySQL.POSControl.CDBUtil, objCnn As MySqlConnection) As PropertyValue_Data
            Dim values As New PropertyValue_Data
            ' Property names that no Case matches are skipped, and a setting with no row keeps 0.
            ' If a name repeats, the last row read wins. CInt throws on a value it cannot convert.
            For Each row As DataRow In objDB.List("SELECT PropertyName, PropertyValue FROM programproperty", objCnn).Rows
                Select Case row("PropertyName")
                    Case "HasTemplateFeature"
                        values.HasTemplateFeature = CInt(row("PropertyValue"))
                    Case "HasPrefinishFeature"
                        values.HasPrefinishFeature = CInt(row("PropertyValue"))
                    Case "ReceiveFromPage"
                        values.ReceiveFromPage = CInt(row("PropertyValue"))
                End Select
            Next
            Return values
        End Function

        Public Shared Sub ClearCurrentStaffAccessDocument(objDB As POSMySQL.POSControl.CDBUtil, objCnn As MySqlConnection, staffID As Integer)
            ' Deletes every staffaccessdocument row of this staff member and leaves other staff
            ' members' rows in place. ControlPanelTests expects staff 1's rows to be gone after a
            ' page load while staff 2's remain.
            objDB.Execute("DELETE FROM staffaccessdocument WHERE StaffID = @p0", objCnn, staffID)
        End Sub

        Public Shared Sub ClearCurrentStaffAccessDocumentBatch(objDB As POSMySQL.POSControl.CDBUtil, objCnn As MySqlConnection, staffID As Integer)
            ' This is the batch counterpart of ClearCurrentStaffAccessDocument, with the same
            ' per-staff scope.
            objDB.Execute("DELETE FROM staffaccessdocumentbatch WHERE StaffID = @p0", objCnn, staffID)
        End Sub
    End Class
End Namespace
