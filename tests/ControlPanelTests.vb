''' <summary>
''' Checks the control panel's HTML against the database. The tests cover which permission groups
''' and items a staff role sees in English and Thai, how transfer group items repeat per group, and
''' how settings show or hide items. They also check what each load writes to the database. Tests
''' that change rows restore them in Finally blocks, so later tests still see the seeded data.
''' </summary>
Public Class ControlPanelTests
    ''' <summary>
    ''' This query string asks for language 1, staff 1, role 1 and inventory 1, and the tests expect
    ''' it copied into each item link.
    ''' </summary>
    Private Const Role1 As String = "LangID=1&StaffID=1&StaffRoleID=1&InvenID=1"

    <Fact>
    Public Sub ShowsTheRolesGroupsAndItems_InTheStaffsLanguage()
        Dim english As String = Page(Role1)
        Assert.Contains("<b>Inventory</span></b>", english)
        Assert.Contains("<b>Reports</span></b>", english)
        Assert.Contains("<a href=""Inventory/Material.aspx?Action=1&LangID=1&StaffID=1&StaffRoleID=1&InvenID=1"" target=""_blank""><img src=""images/icon/15020.png"" alt=""Material""><span>Material</span></a>", english)
        Assert.DoesNotContain("Vendor report", english)
        Assert.Contains("<span>Batch  Request</span>", english)

        Dim thai As String = Page("LangID=2&StaffID=1&StaffRoleID=1&InvenID=1")
        Assert.Contains("<b>คลังสินค้า</span></b>", thai)
        Assert.Contains("<span>วัตถุดิบ</span>", thai)
        Assert.Contains("<span>รอบใบเบิก</span>", thai)

        ' The page takes StaffID and StaffRoleID from the staffs table rather than the query
        ' string. The query below asks for role 1, yet the expected links carry StaffID 3 and
        ' StaffRoleID 2.
        Try
            Sql("UPDATE staffs SET StaffID = 3, StaffRoleID = 2")
            Dim role2 As String = Page("LangID=1&StaffID=1&StaffRoleID=1&InvenID=2")
            Assert.Contains("<a href=""Report/Vendor.aspx?Action=1&LangID=1&StaffID=3&StaffRoleID=2&InvenID=2"" ><img src=""images/icon/15099.png""", role2)
            Assert.DoesNotContain("Stock count", role2)
        Finally
            Sql("UPDATE staffs SET StaffID = 1, StaffRoleID = 1")
        End Try
    End Sub

    <Fact>
    Public Sub TransferGroupItems_OncePerGroup_PrepareOrderOnlyAtInventory1()
        Dim page1 As String = Page(Role1)
        ' Item 15002 appears once per transfer group, twice here. The links below carry each
        ' group's own document type ids, for example request type 1002 with transfer type 1001.
        Assert.Equal(2, Count(page1, "images/icon/15002.png"))
        Assert.Contains("href=""Inventory/RequestDocument.aspx?Action=1&LangID=1&StaffID=1&StaffRoleID=1&InvenID=1&DocumentTypeID=1002""", page1)
        Assert.Contains("href=""Inventory/ReceiveFromTransfer.aspx?Action=1&LangID=1&StaffID=1&StaffRoleID=1&InvenID=1&DocumentTypeID=4&RequestDocumentTypeID=17""", page1)
        Assert.Contains("href=""Inventory/TransferDocument.aspx?Action=1&LangID=1&StaffID=1&StaffRoleID=1&InvenID=1&DocumentTypeID=1000&RequestDocumentTypeID=1002&TranferDocumentTypeID=1001""", page1)
        Assert.Contains("href=""Inventory/ReceiveFromTransferWithCostDocument.aspx?Action=1&LangID=1&StaffID=1&StaffRoleID=1&InvenID=1&DocumentTypeID=47&RequestDocumentTypeID=1002&TranferDocumentTypeID=46""", page1)
        Assert.Equal(2, Count(page1, "images/icon/15003.png"))
        ' Item 15003 shows for inventory 1 but not for inventory 2.
        Assert.Equal(0, Count(Page("LangID=1&StaffID=1&StaffRoleID=1&InvenID=2"), "images/icon/15003.png"))
    End Sub

    <Fact>
    Public Sub ItemRules_TransferOut_PurchaseURL_AndTargetByGroup()
        Dim html As String = Page(Role1)
        Assert.Contains("Inventory/TransferOutDocument.aspx?Action=1&LangID=1&StaffID=1&StaffRoleID=1&InvenID=1&DocumentTypeID=6&RequestDocumentTypeID=6"" target=""_blank"">", html)
        Assert.Contains("href=""Inventory/PurchaseDocument.aspx?Action=1&", html)
        Assert.DoesNotContain("Purcahse", html)
        Assert.Contains("Report/StockCard.aspx?Action=1&LangID=1&StaffID=1&StaffRoleID=1&InvenID=1"" target=""_blank"">", html)
        Assert.Contains("Report/StockBalance.aspx?Action=1&LangID=1&StaffID=1&StaffRoleID=1&InvenID=1"" >", html)
        Assert.Contains("Inventory/StockCount.aspx?Action=1&LangID=1&StaffID=1&StaffRoleID=1&InvenID=1"" >", html)
    End Sub

    <Fact>
    Public Sub TemplateAndPrefinishItems_FollowTheSettings()
        ' These six items depend on HasTemplateFeature and HasPrefinishFeature, and setting both
        ' to 0 hides every one of them.
        Dim items As String() = {"15005", "15006", "15013", "15014", "15011", "15012"}
        Dim html As String = Page(Role1)
        Assert.All(items, Sub(id) Assert.Contains("images/icon/" & id & ".png", html))
        Try
            Sql("UPDATE programproperty SET PropertyValue = '0' WHERE PropertyName IN ('HasTemplateFeature', 'HasPrefinishFeature')")
            html = Page(Role1)
            Assert.All(items, Sub(id) Assert.DoesNotContain("images/icon/" & id & ".png", html))
        Finally
            Sql("UPDATE programproperty SET PropertyValue = '1' WHERE PropertyName IN ('HasTemplateFeature', 'HasPrefinishFeature')")
        End Try
    End Sub

    <Fact>
    Public Sub EachLoad_ClearsThatStaffsOpenRecords_SavesThePath_AddsMissingProperties_ReleasesItsConnection()
        ' Rows are seeded for staff 1 and staff 2, and only staff 1's rows should be removed by
        ' the load.
        Sql("INSERT INTO staffaccessdocument VALUES (1, 1, 1), (2, 2, 1)")
        Sql("INSERT INTO staffaccessdocumentbatch VALUES (1, 1, 1), (2, 2, 1)")
        ' The path is blanked so that the load's write of it can be seen.
        Sql("UPDATE programproperty SET PropertyValue = '' WHERE PropertyName = 'InventoryPhysicalPath'")
        ' Type 102 loses its property row and 101 is set to 5. After a load, 102 must be re-added
        ' with default 0 while 101 keeps 5.
        Sql("DELETE FROM documenttypeproperty WHERE DocumentTypeID = 102")
        Sql("INSERT INTO documenttypeproperty VALUES (101, 5) ON DUPLICATE KEY UPDATE PropertyValue = 5")
        Page(Role1)
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM staffaccessdocument WHERE StaffID = 1"))
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM staffaccessdocumentbatch WHERE StaffID = 1"))
        Assert.NotEqual(0L, Sql("SELECT COUNT(*) FROM staffaccessdocument WHERE StaffID = 2"))
        Assert.NotEqual(0L, Sql("SELECT COUNT(*) FROM staffaccessdocumentbatch WHERE StaffID = 2"))
        Assert.EndsWith("/src/", CStr(Sql("SELECT PropertyValue FROM programproperty WHERE PropertyName = 'InventoryPhysicalPath'")))
        Assert.Equal("101:5,102:0", CStr(Sql("SELECT GROUP_CONCAT(DocumentTypeID, ':', PropertyValue ORDER BY DocumentTypeID) FROM documenttypeproperty")))
        For i As Integer = 1 To 5
            Page(Role1)
        Next
        ' After six loads, at most one other connection of the inventory user may remain, so loads
        ' must not leave their connections open.
        Assert.Equal(1L, Sql("SELECT COUNT(*) FROM information_schema.processlist WHERE USER = 'inventory' AND ID <> CONNECTION_ID()"))
    End Sub
End Class
