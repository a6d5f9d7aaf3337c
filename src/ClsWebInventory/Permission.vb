Namespace ClsWebInventory
    Public Class PermissionItem_Data
        Public PermissionItemID As Integer
        Public PermissionItemName As String
        Public PermissionItemURL As String
    End Class

    Public Class PermissionGroup_Data
        Public PermissionGroupID As Integer
        Public PermissionGroupName As String
        ''' <summary>
        ''' This list is created with the group, so PermissionItemData can append items to it as
        ''' soon as the group is added.
        ''' </summary>
        Public PermissionItem As New List(Of PermissionItem_Data)
    End Class

    Public Class Permission
        'Permission items that the control panel shows by the program's settings.
        Public Enum ObjectType
            MonthlySale = 15011
            DailySale = 15012
            BOQ = 15013
            BOQPrice = 15014
        End Enum

        'The permission groups in order, each with the items the staff role may use, named in the staff's language.
        Public Shared Function PermissionItemData(objDB As POSMySQL.POSControl.CDBUtil, objCnn As MySqlConnection, staffRoleID As Integer, langID As Integer) As List(Of PermissionGroup_Data)
            Dim groups As New List(Of PermissionGroup_Data)
            ' @p0 binds the role and @p1 the language. Language 2 takes the NameTH columns and any
            ' other value takes NameEN. The loop below needs each group's rows to arrive together,
            ' and ordering by GroupOrder then ItemOrder gives that when each group has its own
            ' GroupOrder.
            Dim dt As DataTable = objDB.List("SELECT g.PermissionGroupID, IF(@p1 = 2, g.NameTH, g.NameEN) AS GroupName," &
                                             " i.PermissionItemID, IF(@p1 = 2, i.NameTH, i.NameEN) AS ItemName, i.PermissionItemURL" &
                                             " FROM permissiongroup g INNER JOIN permissionitem i ON i.PermissionGroupID = g.PermissionGroupID" &
                                             " INNER JOIN staffrolepermission r ON r.PermissionItemID = i.PermissionItemID" &
                                             " WHERE r.StaffRoleID = @p0 ORDER BY g.GroupOrder, i.ItemOrder", objCnn, staffRoleID, langID)
            For Each row As DataRow In dt.Rows
                ' A new group starts whenever the row's group id differs from the last group's id.
                ' For example, rows with group ids 1, 1, 2 give two groups, holding two items and
                ' one item. A role with no rows gives an empty list.
                If groups.Count = 0 OrElse groups.Last.PermissionGroupID <> row("PermissionGroupID") Then
                    groups.Add(New PermissionGroup_Data With {.PermissionGroupID = row("PermissionGroupID"), .PermissionGroupName = row("GroupName")})
                End If
                ' Each item goes into the group added most recently, which is the group of the
                ' current row.
                groups.Last.PermissionItem.Add(New PermissionItem_Data With {.PermissionItemID = row("PermissionItemID"), .PermissionItemName = row("ItemName"), .PermissionItemURL = row("PermissionItemURL")})
            Next
            Return groups
        End Function
    End Class
End Namespace
