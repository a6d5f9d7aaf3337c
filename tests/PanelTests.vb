''' <summary>
''' Checks the four alert panels for inventory 1 against seeded documents: batches not approved,
''' documents not approved, documents sent from other inventories and purchase orders not received.
''' Each test cuts one panel out by its div id. It then checks headings with row counts, link
''' targets with their query strings, column values and the seeded rows that must be left out. The
''' last test checks titles and headings in English and Thai.
''' </summary>
Public Class PanelTests
    Private Const Query As String = "LangID=1&StaffID=1&StaffRoleID=1&InvenID=1"
    ''' <summary>
    ''' These are the same values with a leading "&amp;", because panel links append them after
    ''' their own parameters.
    ''' </summary>
    Private Const Pms As String = "&LangID=1&StaffID=1&StaffRoleID=1&InvenID=1"

    Private Shared Function Panel(html As String, id As String) As String
        Dim start As Integer = html.IndexOf("<div id=""" & id & """>")
        ' The panel runs from its opening div to the first "</div>" followed by a line feed. A
        ' missing id makes IndexOf return -1, and Substring then throws.
        Return html.Substring(start, html.IndexOf("</div>" & vbLf, start) - start)
    End Function

    <Fact>
    Public Sub BatchPanel_ListsTheInventorysBatchesNotApproved_ByType()
        Dim html As String = Panel(Page(Query), "dvNotApproveBatch")
        ' Each heading shows the type name and its row count; for example, two transfer batches
        ' give "Transfer (2)".
        Assert.Contains("<span>Transfer (2)</span>", html)
        Assert.Contains("<span>Request (1)</span>", html)
        Assert.Contains("<td class=""title"">To inventory</td>", html)
        ' Batch links open PackingManagement with an Action that depends on the batch type: 6 for
        ' transfer batches and 2 for request batches.
        Assert.Contains("<a  href=""Inventory/PackingManagement.aspx?Action=6&DocumentTypeID=3&RequestDocumentTypeID=17" & Pms & "&DocumentID=1&DocumentShopID=1"">TB-001</a></td><td>Branch 1</td><td>01/12/2026</td><td>first transfer batch</td>", html)
        Assert.Contains("<a  href=""Inventory/PackingManagement.aspx?Action=2&DocumentTypeID=17&RequestDocumentTypeID=17" & Pms & "&DocumentID=2&DocumentShopID=1"">RB-002</a>", html)
        ' TB-003 and TB-004 are seeded batches that must not qualify for this panel.
        Assert.DoesNotContain("TB-003", html)
        Assert.DoesNotContain("TB-004", html)
    End Sub

    <Fact>
    Public Sub NotApprovePanel_ListsTheInventorysDocumentsNotApproved_WithTheirLinks()
        Dim html As String = Panel(Page(Query), "NotApprove")
        Assert.Contains("<span>Purchase order (2)</span>", html)
        Assert.Contains("<span>Transfer (2)</span>", html)
        ' Database text is HTML-encoded, so the note's i tags appear as &lt;i&gt;.
        Assert.Contains("<a  href=""Inventory/PurchaseDocument.aspx?Action=2" & Pms & "&DocumentID=1&DocumentShopID=1"">PO-001</a></td><td>Head Office</td><td>03/12/2026</td><td>INV-1</td><td>first &lt;i&gt;order&lt;/i&gt;</td><td>Fresh Foods</td>", html)
        ' Two orders of the same type link to different pages, so the target depends on the
        ' document and not only on its type.
        Assert.Contains("<a  href=""Inventory/PurchaseDocument_New.aspx?Action=2" & Pms & "&DocumentID=2&DocumentShopID=1"">PO-002</a>", html)
        Assert.Contains("<a  href=""Inventory/TransferDocument.aspx?Action=2&DocumentTypeID=3&RequestDocumentTypeID=17" & Pms & "&DocumentID=3&DocumentShopID=1"">TR-003</a></td><td>Branch 1</td>", html)
        ' TR-004 links to PackingManagement with DocumentID 1, the same link as batch TB-001, and
        ' not with an id of its own.
        Assert.Contains("<a  href=""Inventory/PackingManagement.aspx?Action=6&DocumentTypeID=3&RequestDocumentTypeID=17" & Pms & "&DocumentID=1&DocumentShopID=1"">TR-004</a>", html)
        Assert.Contains("<a  href=""Inventory/AddReduceStock.aspx?Action=2&DocumentTypeID=101" & Pms & "&DocumentID=6&DocumentShopID=1"">AD-006</a>", html)
        ' A document with no page of its own gets a link to #.
        Assert.Contains("<a  href=""#"">PR-007</a>", html)
        Assert.Contains("<a  href=""Inventory/ReceiveFromTransfer.aspx?Action=2&DocumentTypeID=25&RequestDocumentTypeID=17&TranferDocumentTypeID=3" & Pms & "&DocumentID=5&DocumentShopID=1"">RT-005</a>", html)
        Assert.DoesNotContain("TR-008", html)
        Assert.DoesNotContain("TR-009", html)
        Try
            ' Setting ReceiveFromPage to 1 switches the receive link from ReceiveFromTransfer to
            ' ReceiveCompareFromTranfer.
            Sql("UPDATE programproperty SET PropertyValue = '1' WHERE PropertyName = 'ReceiveFromPage'")
            Assert.Contains("<a  href=""Inventory/ReceiveCompareFromTranfer.aspx?Action=2&DocumentTypeID=25&RequestDocumentTypeID=17&TranferDocumentTypeID=3" & Pms & "&DocumentID=5&DocumentShopID=1"">RT-005</a>", Page(Query))
        Finally
            Sql("UPDATE programproperty SET PropertyValue = '0' WHERE PropertyName = 'ReceiveFromPage'")
        End Try
    End Sub

    <Fact>
    Public Sub OtherBranchPanel_ListsDocumentsSentHereNotYetReceived()
        ' This panel lists documents sent to inventory 1 by other inventories. Their links use
        ' Action 4 and add DocumentStatus, InvID and RefDocumentShopID, with RefDocumentShopID
        ' equal to the sender's shop.
        Dim html As String = Panel(Page(Query), "OtherBranch")
        Assert.Contains("<span>Transfer (1)</span>", html)
        Assert.Contains("<span>Transfer with cost (1)</span>", html)
        ' The approve date column shows the time as well as the date.
        Assert.Contains("<a  href=""Inventory/ReceiveFromTransfer.aspx?Action=4&DocumentTypeID=25&RequestDocumentTypeID=17&TranferDocumentTypeID=3" & Pms & "&DocumentID=10&DocumentShopID=2&DocumentStatus=2&InvID=1&RefDocumentShopID=2"">TR-010</a></td><td>Branch 1</td><td>06/12/2026</td><td>06/12/2026 10:30:00</td><td>REF-10</td><td>from branch 1</td>", html)
        Assert.Contains("<a  href=""Inventory/ReceiveFromTransferWithCostDocument.aspx?Action=4&DocumentTypeID=47&RequestDocumentTypeID=17&TranferDocumentTypeID=46" & Pms & "&DocumentID=11&DocumentShopID=3&DocumentStatus=2&InvID=1&RefDocumentShopID=3"">TC-011</a>", html)
        Assert.Contains("<a  href=""#"">RC-014</a>", html)
        Assert.DoesNotContain("TR-009", html)
        Assert.DoesNotContain("TR-012", html)
        Assert.DoesNotContain("TR-013", html)
    End Sub

    <Fact>
    Public Sub PODocumentPanel_ListsApprovedOrdersNotReceived_OfEveryInventory()
        ' PO-021 belongs to inventory 2 yet is listed, so this panel is not limited to inventory
        ' 1.
        Dim html As String = Panel(Page(Query), "PODocument")
        Assert.Contains("<span>Purchase order (2)</span>", html)
        Assert.Contains("<a href=""Inventory/PurchaseDocument.aspx?Action=2" & Pms & "&DocumentID=20&DocumentShopID=1"">PO-020</a></td><td>Head Office</td><td>08/12/2026</td><td>Fresh Foods</td><td>INV-20</td>", html)
        ' Each order also gets a separate "Click" link that receives it with document type 2 and
        ' Action 4.
        Assert.Contains("<a  href=""Inventory/ReceiveFromPO.aspx?Action=4&DocumentTypeID=2" & Pms & "&DocumentID=20&DocumentShopID=1&DocumentStatus=2&InvID=1&RefDocumentShopID=1"">Click</a>", html)
        Assert.Contains("<a  href=""Inventory/ReceiveFromPO_New.aspx?Action=4&DocumentTypeID=2" & Pms & "&DocumentID=21&DocumentShopID=2&DocumentStatus=2&InvID=1&RefDocumentShopID=2"">Click</a>", html)
        Assert.DoesNotContain("PO-022", html)
        ' PO-001 is not approved yet, so it appears in the NotApprove panel instead of this one.
        Assert.DoesNotContain("PO-001", html)
    End Sub

    <Fact>
    Public Sub TitlesAndColumnHeadings_InEnglishAndThai()
        Dim english As String = Page(Query)
        Assert.Contains("<span id=""lblNotApprove"">Documents not approved</span>", english)
        Assert.Contains("<span id=""lblOtherBranch"">Documents from other inventories</span>", english)
        Assert.Contains("<span id=""lblPODocument"">Purchase orders not received</span>", english)
        Assert.Contains("<span id=""lblAlertDocumentBatch"">Document batches not approved</span>", english)
        ' These headings are the document columns of the documents-from-other-inventories panel,
        ' in the same order as the TR-010 row.
        Assert.Contains("<td class=""title"">Document No.</td><td class=""title"">From inventory</td><td class=""title"">Document date</td><td class=""title"">Approve date</td><td class=""title"">Ref. No.</td><td class=""title"">Remark</td>", english)

        ' LangID 2 switches the titles, headings and type names to Thai.
        Dim thai As String = Page("LangID=2&StaffID=1&StaffRoleID=1&InvenID=1")
        Assert.Contains("<span id=""lblNotApprove"">เอกสารที่ยังไม่อนุมัติ</span>", thai)
        Assert.Contains("<span id=""lblPODocument"">ใบสั่งซื้อที่ยังไม่ได้รับสินค้า</span>", thai)
        Assert.Contains("<td class=""title"">ผู้จำหน่าย</td></td><td class=""title"">เลขที่อ้างอิง</td>", thai)
        Assert.Contains("<span>ใบสั่งซื้อ (2)</span>", thai)
    End Sub
End Class
