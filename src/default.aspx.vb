Imports System.Web.UI

''' <summary>
''' Code-behind for the inventory start page. For a signed-in user it builds the menu of permitted
''' function icons and four alert lists of pending documents, each as an HTML string written into a
''' server container. Page_Load runs the whole sequence. The two SetURL functions map a document
''' type to the page that opens it. Nothing at all is rendered for a request that is not
''' authenticated.
''' </summary>
Public Class _Default
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Database helper used for every query on this page and passed into every library call. The
    ''' connection field below is replaced by the one it opens in Page_Load.
    ''' </summary>
    Dim objDB As New POSMySQL.POSControl.CDBUtil
    ''' <summary>
    ''' This initial instance is used only if Page_Load skips the setup step. Page_Unload closes
    ''' whichever instance the field holds when the request ends.
    ''' </summary>
    Dim objCnn As New MySql.Data.MySqlClient.MySqlConnection
    ''' <summary>
    ''' Invariant culture keeps the dd/MM/yyyy output fixed whatever the server culture is. With it,
    ''' the fifth of March always renders as 05/03 followed by the year.
    ''' </summary>
    Dim InvC As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' Starting value only. Page_Load overwrites it from InvenID before it is used, and the value 1
    ''' is what lets the PrepareOrderNewRound icons appear.
    ''' </summary>
    Private InvId As Integer = 1
    ''' <summary>
    ''' Starting value; Page_Load replaces it with the LangID query value. It selects the language
    ''' texts and also the batch-label prefix in the menu.
    ''' </summary>
    Private langID As Integer = 1
    ''' <summary>
    ''' Starting value. Page_Load replaces it with the StaffID column of the staffs row for the
    ''' signed-in name, not with the query-string number.
    ''' </summary>
    Private staffID As Integer = 2
    ''' <summary>
    ''' Starting value. Like staffID, Page_Load replaces it from the staffs row; it then drives the
    ''' shop setup and the permission lookup.
    ''' </summary>
    Private staffRoleID As Integer = 2
    ''' <summary>
    ''' Holds the result of the most recent language lookup. SetLanguage loads it twice and reads
    ''' entries by position, so the order of entries in the resource file matters.
    ''' </summary>
    Dim ListLangData As New List(Of pRoMiSeLanguage.Language_Data)
    ''' <summary>
    ''' Query-string suffix appended to every link the page builds. It lets each target page receive
    ''' the same language, staff, role and inventory values.
    ''' </summary>
    Dim pms_url As String = ""
    ''' <summary>
    ''' Inventory module created in Page_Load. All four alert searches call it, so they only work
    ''' after it is created.
    ''' </summary>
    Dim objInv As POSInventoryPOROModule.POSInventoryPOROModule
    ''' <summary>
    ''' Feature flags loaded in Page_Load. HasTemplateFeature and HasPrefinishFeature gate menu
    ''' icons, and ReceiveFromPage picks a receive page in SetURLNotApprove.
    ''' </summary>
    Dim ReceiveSetting As New ClsWebInventory.PropertyValue_Data

    ''' <summary>
    ''' Order inside this handler matters. First the connection and staff row, then the query
    ''' checks, then the library setup and the inventory module, then the language texts, then the
    ''' menu, and last the alert lists. The alert lists use label texts and objInv set up earlier in
    ''' that order.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If User.Identity.IsAuthenticated Then
            ' The connection stays open for the rest of the request, across every helper call, and
            ' is closed only in Page_Unload.
            objCnn = objDB.EstablishConnection
            ' Looks up the staff record by login name through a bound parameter. The StaffID and
            ' StaffRoleID reads below take Rows(0), so the name must match at least one staffs
            ' row.
            Dim dtStaff As DataTable = objDB.List("SELECT StaffID, StaffRoleID FROM staffs WHERE UserName=@p0", objCnn, User.Identity.Name)

            ' Because And does not short-circuit, IsNumeric also runs on a missing value; it
            ' returns False there, so the branch still redirects. For example, LangID=2 sets
            ' langID to 2, while LangID=en or no LangID sends the user to logout.aspx. The
            ' one-argument Redirect ends the response, so no later step runs.
            If Not Request.QueryString("LangID") Is Nothing And IsNumeric(Request.QueryString("LangID")) Then
                langID = CInt(Request.QueryString("LangID"))
            Else
                Response.Redirect("logout.aspx")
            End If

            ' The query-string StaffID only has to be present and numeric. The value stored comes
            ' from the database row, so putting a different number in the URL does not change
            ' staffID.
            If Not Request.QueryString("StaffID") Is Nothing And IsNumeric(Request.QueryString("StaffID")) Then
                staffID = CInt(dtStaff.Rows(0)("StaffID"))
            Else
                Response.Redirect("logout.aspx")
            End If

            ' Same rule for the role: presence and numeric form are checked on the query value,
            ' but the stored role comes from the staffs row.
            If Not Request.QueryString("StaffRoleID") Is Nothing And IsNumeric(Request.QueryString("StaffRoleID")) Then
                staffRoleID = CInt(dtStaff.Rows(0)("StaffRoleID"))
            Else
                Response.Redirect("logout.aspx")
            End If

            ' With LangID 1, staff 5, role 3 and InvenID 7, the suffix is
            ' "&LangID=1&StaffID=5&StaffRoleID=3&InvenID=7". Its leading & means it is always
            ' appended after text that already holds the page path.
            pms_url = "&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&InvenID=" & Request.QueryString("InvenID")

            Dim cntGrp As Integer
            Dim cnt As Integer
            ' InvenID is converted here and used for the inventory module, the alert searches and
            ' the PrepareOrderNewRound check. pms_url carries the raw query text instead.
            InvId = CInt(Request.QueryString("InvenID"))
            Dim strShopPermission As String = ""
            Dim searchList As New List(Of ClsWebInventory.Shop_Data)
            ' Shop setup for the current role runs on every request, postback or not, before any
            ' document lists are read.
            ClsWebInventory.Shops.InventoryDefault(objDB, objCnn, staffRoleID, searchList, strShopPermission)
            ' Passes the application's physical folder to the inventory library over the shared
            ' connection on each load.
            ClsWebInventory.InventoryUtil.SaveInventoryPhysicalPath(objDB, objCnn, Request.PhysicalApplicationPath)

            Dim listPermissionGroup As List(Of ClsWebInventory.PermissionGroup_Data)
            ' Built with the staff, inventory and language resolved above. It must exist before
            ' the transfer-group listing and the four Search methods.
            objInv = New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, staffID, InvId, langID)
            ' The settings are loaded before the menu is built and before any SetURLNotApprove
            ' call, because both read ReceiveSetting.
            ReceiveSetting = ClsWebInventory.Shops.GetPropertyValue(objDB, objCnn)
            ' Clears the staff's current document and batch access entries on every load, before
            ' any list on this page is built.
            ClsWebInventory.Shops.ClearCurrentStaffAccessDocument(objDB, objCnn, staffID)
            ClsWebInventory.Shops.ClearCurrentStaffAccessDocumentBatch(objDB, objCnn, staffID)
            Dim listRequest As New List(Of POSInventoryPOROModule.DocumentTypeFromTransferGroup_Data)
            Dim listReceiveOrder As New List(Of POSInventoryPOROModule.DocumentTypeFromTransferGroup_Data)
            Dim listReceive As New List(Of POSInventoryPOROModule.DocumentTypeFromTransferGroup_Data)
            Dim listTranfer As New List(Of POSInventoryPOROModule.DocumentTypeFromTransferGroup_Data)
            Dim tmp As String = ""
            ' One call fills all four type lists. The menu cases below index listRequest and
            ' listTranfer with the loop counter of listReceiveOrder or listReceive, so those lists
            ' must be at least as long as the list being looped over.
            objInv.TransferGroup_ListAllTransferGroupDocument(listRequest, listReceive, listReceiveOrder, listTranfer, tmp)
            ' Runs the add/reduce document-type property check before the permission groups are
            ' read.
            objInv.AddReduce_CheckAndAutoAddDocumentTypeProperty()
            ' Permission groups and their items for this role, with names in the chosen language.
            ' This list alone decides which icons the menu can show.
            listPermissionGroup = ClsWebInventory.Permission.PermissionItemData(objDB, objCnn, staffRoleID, langID)


            ' Must run before the alert searches, because their table headers copy the label texts
            ' that this call sets.
            SetLanguage()

            ' The menu HTML is built only on the first request. On a postback cpanel is not
            ' rebuilt here.
            If Not Me.Page.IsPostBack Then
                ' Prefix for the PrepareOrderNewRound labels. It is set inside that case on each
                ' pass, so it is empty everywhere else.
                Dim AddInvName As String = ""
                Dim strHtml As New System.Text.StringBuilder
                ' A group whose item list is empty produces no markup at all, not even its title
                ' table.
                If listPermissionGroup.Count > 0 Then
                    For cntGrp = 0 To listPermissionGroup.Count - 1
                        If listPermissionGroup(cntGrp).PermissionItem.Count > 0 Then

                            ' Title table for the group, followed by a separate adminform table.
                            ' All of the group's icons are floated left inside that table's single
                            ' cell.
                            strHtml.Append("<table style=""width:100%;"">")
                            strHtml.Append("<tr>")
                            strHtml.Append("<td>")
                            strHtml.Append("<span><b>" & listPermissionGroup(cntGrp).PermissionGroupName & "</span></b></a>")
                            strHtml.Append("</td>")
                            strHtml.Append("</tr>")
                            strHtml.Append("</table>")

                            strHtml.Append("<table class=""adminform"">")
                            strHtml.Append("<tr>")
                            strHtml.Append("<td>")
                            For cnt = 0 To listPermissionGroup(cntGrp).PermissionItem.Count - 1
                                ' For item 15140 the substring "Purcahse" in its URL becomes
                                ' "Purchase". The change is made on the list item itself before
                                ' the link is built.
                                If listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID = 15140 Then
                                    listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL = listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL.Replace("Purcahse", "Purchase")
                                End If
                                Dim customURL As String = ""
                                ' Opens in a new tab for every group except 24, and also for item
                                ' 15097 even when it is in group 24. For example, group 10 item
                                ' 15001 gets a new tab, group 24 item 15097 gets a new tab, and
                                ' group 24 item 15001 stays in the same window. Some cases below
                                ' override this value.
                                If listPermissionGroup(cntGrp).PermissionGroupID <> 24 Or listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID = 15097 Then
                                    customURL = "target=""_blank"""
                                End If
                                ' Cases are tested in order against PermissionItemID, mixing
                                ' module constants and literal IDs, and the first match wins.
                                ' Items that match none of these cases fall through to the nested
                                ' Select.
                                Select Case listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID
                                    ' One icon with fixed DocumentTypeID 6 and
                                    ' RequestDocumentTypeID 6, labelled with the permission item
                                    ' name.
                                    Case 15130

                                        strHtml.Append("<div style=""float: left;"">")
                                        strHtml.Append("<div class=""icon"">")
                                        strHtml.Append("<a href=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL & pms_url & "&DocumentTypeID=6&RequestDocumentTypeID=6"" " & customURL & ">")
                                        strHtml.Append("<img src=""images/icon/" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID & ".png"" alt=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & """>")
                                        strHtml.Append("<span>" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & "</span></a>")
                                        strHtml.Append("</div>")
                                        strHtml.Append("</div>")

                                    ' Draws one icon per receive-order type. Each link pairs that
                                    ' type with the request type at the same index, and the label
                                    ' comes from listReceiveOrder. An empty listReceiveOrder shows
                                    ' nothing for this item.
                                    Case POSInventoryPOROModule.ObjectType.GroupInventoryReceive
                                        For cntGrp2 As Integer = 0 To listReceiveOrder.Count - 1
                                            strHtml.Append("<div style=""float: left;"">")
                                            strHtml.Append("<div class=""icon"">")
                                            strHtml.Append("<a href=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL & pms_url & "&DocumentTypeID=" & listReceiveOrder(cntGrp2).DocumentTypeID & "&RequestDocumentTypeID=" & listRequest(cntGrp2).DocumentTypeID & """ " & customURL & ">")
                                            strHtml.Append("<img src=""images/icon/" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID & ".png"" alt=""" & listReceiveOrder(cntGrp2).DocumentTypeName & """>")
                                            strHtml.Append("<span>" & listReceiveOrder(cntGrp2).DocumentTypeName & "</span></a>")
                                            strHtml.Append("</div>")
                                            strHtml.Append("</div>")
                                        Next
                                    ' Draws one icon per request type, passing only its
                                    ' DocumentTypeID and labelled with that type's name.
                                    Case POSInventoryPOROModule.ObjectType.GroupInventoryRequest
                                        For cntGrp2 As Integer = 0 To listRequest.Count - 1
                                            strHtml.Append("<div style=""float: left;"">")
                                            strHtml.Append("<div class=""icon"">")
                                            strHtml.Append("<a href=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL & pms_url & "&DocumentTypeID=" & listRequest(cntGrp2).DocumentTypeID & """ " & customURL & ">")
                                            strHtml.Append("<img src=""images/icon/" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID & ".png"" alt=""" & listRequest(cntGrp2).DocumentTypeName & """>")
                                            strHtml.Append("<span>" & listRequest(cntGrp2).DocumentTypeName & "</span></a>")
                                            strHtml.Append("</div>")
                                            strHtml.Append("</div>")
                                        Next

                                    ' Shown only when the inventory ID is 1. The loop runs
                                    ' listReceive.Count times, but both the document and request
                                    ' type IDs and the name come from listRequest at the same
                                    ' index.
                                    Case POSInventoryPOROModule.ObjectType.PrepareOrderNewRound
                                        If InvId = 1 Then

                                            For cntGrp2 As Integer = 0 To listReceive.Count - 1

                                                ' langID 1 gives the English prefix "Batch  ", with
                                                ' two trailing spaces, and any other language gets
                                                ' the non-English prefix. For example, a request
                                                ' type named Request at langID 1 is labelled "Batch
                                                ' Request".
                                                If langID = 1 Then
                                                    AddInvName = "Batch  "
                                                Else
                                                    AddInvName = "รอบ"
                                                End If

                                                strHtml.Append("<div style=""float: left;"">")
                                                strHtml.Append("<div class=""icon"">")
                                                strHtml.Append("<a href=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL & pms_url & "&DocumentTypeID=" & listRequest(cntGrp2).DocumentTypeID & "&RequestDocumentTypeID=" & listRequest(cntGrp2).DocumentTypeID & """ " & customURL & ">")
                                                strHtml.Append("<img src=""images/icon/" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID & ".png"" alt=""" & AddInvName & listRequest(cntGrp2).DocumentTypeName & """>")
                                                strHtml.Append("<span>" & AddInvName & listRequest(cntGrp2).DocumentTypeName & "</span></a>")
                                                strHtml.Append("</div>")
                                                strHtml.Append("</div>")
                                            Next
                                        End If


                                    ' The loop count comes from listReceiveOrder, but the label
                                    ' and DocumentTypeID come from listTranfer.
                                    ' RequestDocumentTypeID comes from listRequest and
                                    ' TranferDocumentTypeID from listReceiveOrder, all at the same
                                    ' index.
                                    Case POSInventoryPOROModule.ObjectType.GroupAddReduceTransfer
                                        For cntGrp2 As Integer = 0 To listReceiveOrder.Count - 1
                                            strHtml.Append("<div style=""float: left;"">")
                                            strHtml.Append("<div class=""icon"">")
                                            strHtml.Append("<a href=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL & pms_url & "&DocumentTypeID=" & listTranfer(cntGrp2).DocumentTypeID & "&RequestDocumentTypeID=" & listRequest(cntGrp2).DocumentTypeID & "&TranferDocumentTypeID=" & listReceiveOrder(cntGrp2).DocumentTypeID & """ " & customURL & ">")
                                            strHtml.Append("<img src=""images/icon/" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID & ".png"" alt=""" & listTranfer(cntGrp2).DocumentTypeName & """>")
                                            strHtml.Append("<span>" & listTranfer(cntGrp2).DocumentTypeName & "</span></a>")
                                            strHtml.Append("</div>")
                                            strHtml.Append("</div>")
                                        Next

                                    ' Shown only when HasTemplateFeature equals 1, and any other
                                    ' value hides the icon. customURL is cleared so the page opens
                                    ' in the same window whatever the group rule chose.
                                    Case POSInventoryPOROModule.ObjectType.ReportTemplate
                                        If ReceiveSetting.HasTemplateFeature = 1 Then
                                            customURL = ""

                                            strHtml.Append("<div style=""float: left;"">")
                                            strHtml.Append("<div class=""icon"">")
                                            strHtml.Append("<a href=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL & pms_url & """ " & customURL & ">")
                                            strHtml.Append("<img src=""images/icon/" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID & ".png"" alt=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & """>")
                                            strHtml.Append("<span>" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & "</span></a>")
                                            strHtml.Append("</div>")
                                            strHtml.Append("</div>")


                                        End If

                                    ' Same gate and same-window rule as the report template item.
                                    Case POSInventoryPOROModule.ObjectType.PurchaseTemplate
                                        If ReceiveSetting.HasTemplateFeature = 1 Then
                                            customURL = ""

                                            strHtml.Append("<div style=""float: left;"">")
                                            strHtml.Append("<div class=""icon"">")
                                            strHtml.Append("<a href=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL & pms_url & """ " & customURL & ">")
                                            strHtml.Append("<img src=""images/icon/" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID & ".png"" alt=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & """>")
                                            strHtml.Append("<span>" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & "</span></a>")
                                            strHtml.Append("</div>")
                                            strHtml.Append("</div>")


                                        End If


                                    ' Draws one icon per receive-order type, each with fixed
                                    ' DocumentTypeID 46 and the request type at that index. Every
                                    ' copy carries the same permission item name. For example, two
                                    ' receive-order types give two identically labelled icons that
                                    ' differ only in RequestDocumentTypeID.
                                    Case POSInventoryPOROModule.ObjectType.GroupReceiveCashOrderRequest
                                        For cntGrp2 As Integer = 0 To listReceiveOrder.Count - 1
                                            strHtml.Append("<div style=""float: left;"">")
                                            strHtml.Append("<div class=""icon"">")
                                            strHtml.Append("<a href=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL & pms_url & "&DocumentTypeID=46&RequestDocumentTypeID=" & listRequest(cntGrp2).DocumentTypeID & """ " & customURL & ">")
                                            strHtml.Append("<img src=""images/icon/" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID & ".png"" alt=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & """>")
                                            strHtml.Append("<span>" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & "</span></a>")
                                            strHtml.Append("</div>")
                                            strHtml.Append("</div>")
                                        Next

                                    ' Same pattern with fixed DocumentTypeID 47 and
                                    ' TranferDocumentTypeID 46, one identically labelled icon per
                                    ' receive-order type.
                                    Case POSInventoryPOROModule.ObjectType.GroupReceiveCashOrderTranferRequest
                                        For cntGrp2 As Integer = 0 To listReceiveOrder.Count - 1
                                            strHtml.Append("<div style=""float: left;"">")
                                            strHtml.Append("<div class=""icon"">")
                                            strHtml.Append("<a href=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL & pms_url & "&DocumentTypeID=47&RequestDocumentTypeID=" & listRequest(cntGrp2).DocumentTypeID & "&TranferDocumentTypeID=46"" " & customURL & ">")
                                            strHtml.Append("<img src=""images/icon/" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID & ".png"" alt=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & """>")
                                            strHtml.Append("<span>" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & "</span></a>")
                                            strHtml.Append("</div>")
                                            strHtml.Append("</div>")
                                        Next


                                    ' Items that matched none of the cases above are tested again
                                    ' against the ClsWebInventory permission constants and two
                                    ' literal IDs.
                                    Case Else
                                        Select Case listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID
                                            ' Shown when HasPrefinishFeature is any non-zero
                                            ' value. It keeps the target chosen by the group rule.
                                            Case ClsWebInventory.Permission.ObjectType.MonthlySale
                                                If ReceiveSetting.HasPrefinishFeature <> 0 Then
                                                    strHtml.Append("<div style=""float: left;"">")
                                                    strHtml.Append("<div class=""icon"">")
                                                    strHtml.Append("<a href=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL & pms_url & """ " & customURL & ">")
                                                    strHtml.Append("<img src=""images/icon/" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID & ".png"" alt=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & """>")
                                                    strHtml.Append("<span>" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & "</span></a>")
                                                    strHtml.Append("</div>")
                                                    strHtml.Append("</div>")
                                                End If

                                            ' Also gated on HasPrefinishFeature, but it always
                                            ' opens in a new tab whatever the group rule chose.
                                            Case ClsWebInventory.Permission.ObjectType.DailySale
                                                If ReceiveSetting.HasPrefinishFeature <> 0 Then
                                                    customURL = "target=""_blank"""
                                                    strHtml.Append("<div style=""float: left;"">")
                                                    strHtml.Append("<div class=""icon"">")
                                                    strHtml.Append("<a href=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL & pms_url & """ " & customURL & ">")
                                                    strHtml.Append("<img src=""images/icon/" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID & ".png"" alt=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & """>")
                                                    strHtml.Append("<span>" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & "</span></a>")
                                                    strHtml.Append("</div>")
                                                    strHtml.Append("</div>")
                                                End If

                                            ' BOQ and BOQPrice need HasTemplateFeature to equal
                                            ' exactly 1. Unlike the template cases above, they
                                            ' keep the group's target.
                                            Case ClsWebInventory.Permission.ObjectType.BOQ, ClsWebInventory.Permission.ObjectType.BOQPrice
                                                If ReceiveSetting.HasTemplateFeature = 1 Then
                                                    strHtml.Append("<div style=""float: left;"">")
                                                    strHtml.Append("<div class=""icon"">")
                                                    strHtml.Append("<a href=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL & pms_url & """ " & customURL & ">")
                                                    strHtml.Append("<img src=""images/icon/" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID & ".png"" alt=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & """>")
                                                    strHtml.Append("<span>" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & "</span></a>")
                                                    strHtml.Append("</div>")
                                                    strHtml.Append("</div>")
                                                End If
                                            ' Item 15056 is always shown and always opens in the
                                            ' same window.
                                            Case 15056
                                                customURL = ""

                                                strHtml.Append("<div style=""float: left;"">")
                                                strHtml.Append("<div class=""icon"">")
                                                strHtml.Append("<a href=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL & pms_url & """ " & customURL & ">")
                                                strHtml.Append("<img src=""images/icon/" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID & ".png"" alt=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & """>")
                                                strHtml.Append("<span>" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & "</span></a>")
                                                strHtml.Append("</div>")
                                                strHtml.Append("</div>")

                                            ' Every other permitted item gets one plain icon,
                                            ' using its own URL, name and icon image, with the
                                            ' group's target rule.
                                            Case Else
                                                strHtml.Append("<div style=""float: left;"">")
                                                strHtml.Append("<div class=""icon"">")
                                                strHtml.Append("<a href=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemURL & pms_url & """ " & customURL & ">")
                                                strHtml.Append("<img src=""images/icon/" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemID & ".png"" alt=""" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & """>")
                                                strHtml.Append("<span>" & listPermissionGroup(cntGrp).PermissionItem(cnt).PermissionItemName & "</span></a>")
                                                strHtml.Append("</div>")
                                                strHtml.Append("</div>")
                                        End Select

                                End Select

                            Next


                            strHtml.Append("</td>")
                            strHtml.Append("</tr>")
                            strHtml.Append("</table>")
                        End If
                    Next

                End If
                ' Replaces the whole content of cpanel, even with an empty string when no group
                ' has items.
                cpanel.InnerHtml = strHtml.ToString


            End If
            ' The four alert lists are rebuilt on every authenticated request, including
            ' postbacks. Each list replaces its own container.
            SearchNotApproveDocumentBatch(InvId)
            SearchNotApproveDocument(InvId)
            SearchDocumentFromOtherInventory(InvId)
            ' Passes -1 instead of the current inventory ID. Inside that method the action link
            ' still uses InvId.
            SearchNotRecievePODocument(-1)
        End If
    End Sub

    ''' <summary>
    ''' Renders one collapsible panel per batch type, using the jpane-toggler and jpane-slider
    ''' classes. Each panel header shows the type name and its batch count, followed by a table of
    ''' the batches. When there are no batch types the container is emptied.
    ''' </summary>
    Private Sub SearchNotApproveDocumentBatch(inventoryId As Integer)
        Dim groupAlertDocumentBatchList As List(Of POSInventoryPOROModule.GroupOfAlertDocumentBatch_Data) = objInv.ListAlertNotApproveDocumentBatch(inventoryId)
        Dim strHtml As New System.Text.StringBuilder

        If groupAlertDocumentBatchList.Count > 0 Then
            For loopBatchType As Integer = 0 To groupAlertDocumentBatchList.Count - 1
                strHtml.Append("<div class=""panel"">")
                ' The h3 id is the batch type ID, and the span shows the name with the batch count
                ' in brackets, for example "Name (3)".
                strHtml.Append("<h3 id=""" & groupAlertDocumentBatchList(loopBatchType).BatchTypeID & """ class=""title jpane-toggler"">")
                strHtml.Append("<span>" & groupAlertDocumentBatchList(loopBatchType).BatchTypeName & " (" & groupAlertDocumentBatchList(loopBatchType).AlertDocumentBatchList.Count & ")</span></h3>")
                strHtml.Append("<div class=""jpane-slider"">")
                strHtml.Append("<table class=""adminlist"">")
                strHtml.Append("<thead>")
                strHtml.Append("<tr>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append("<strong>#</strong>")
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblDocumentNumber.Text)
                strHtml.Append("</td>")

                strHtml.Append("<td class=""title"">")
                ' The third header reads "to inventory" for the two transfer types and the plain
                ' inventory label otherwise. The row cell below always shows InventoryName in both
                ' cases.
                Select Case groupAlertDocumentBatchList(loopBatchType).BatchTypeID
                    Case POSInventoryPOROModule.ObjectType.Tranfer, POSInventoryPOROModule.ObjectType.TransferWithCost
                        strHtml.Append(lblToInventory.Text)
                    Case Else
                        strHtml.Append(lblInventory.Text)
                End Select

                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblDocumentDate.Text)
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblRemark.Text)
                strHtml.Append("</td>")
                strHtml.Append("</tr>")
                strHtml.Append("</thead>")
                strHtml.Append("<tbody>")
                ' Set again for each row from the batch type, so every row in one panel gets the
                ' same target.
                Dim targetWindow As String = ""
                For i As Integer = 0 To groupAlertDocumentBatchList(loopBatchType).AlertDocumentBatchList.Count - 1
                    Select Case groupAlertDocumentBatchList(loopBatchType).BatchTypeID
                        ' Monthly, daily and weekly sale batches open in a new tab, and every
                        ' other type opens in the same window.
                        Case POSInventoryPOROModule.ObjectType.MonthlySale, POSInventoryPOROModule.ObjectType.DailySale, POSInventoryPOROModule.ObjectType.WeeklySale
                            targetWindow = "target=""_blank"""

                        Case Else
                            targetWindow = ""
                    End Select
                    strHtml.Append("<tr>")
                    strHtml.Append("<td style=""text-align:center;"">" & (i + 1) & ".</td>")
                    ' Document ID and shop are passed as 0 with the batch ID and batch shop. In
                    ' SetURLNotApprove a non-zero batch pair selects the batch values. For
                    ' example, batch 12 at shop 3 yields "&DocumentID=12&DocumentShopID=3".
                    strHtml.Append("<td><a " & targetWindow & " href=""" & SetURLNotApprove(groupAlertDocumentBatchList(loopBatchType).BatchTypeID, 0, 0, groupAlertDocumentBatchList(loopBatchType).AlertDocumentBatchList(i).DocumentBatchID, groupAlertDocumentBatchList(loopBatchType).AlertDocumentBatchList(i).ShopID) & """>" & groupAlertDocumentBatchList(loopBatchType).AlertDocumentBatchList(i).BatchNumber & "</a></td>")
                    strHtml.Append("<td>" & groupAlertDocumentBatchList(loopBatchType).AlertDocumentBatchList(i).InventoryName & "</td>")
                    ' Dates use the invariant culture with an explicit pattern, so day and month
                    ' are always two digits.
                    strHtml.Append("<td>" & groupAlertDocumentBatchList(loopBatchType).AlertDocumentBatchList(i).BatchDate.ToString("dd/MM/yyyy", InvC) & "</td>")
                    strHtml.Append("<td>" & Server.HtmlEncode(groupAlertDocumentBatchList(loopBatchType).AlertDocumentBatchList(i).BatchNote) & "</td>")
                    strHtml.Append("</tr>")
                Next
                strHtml.Append("</tbody>")
                strHtml.Append("</table>")
                strHtml.Append("</div>")
                strHtml.Append("</div>")
            Next
        End If
        ' Assigned whether or not anything was built, so stale content from view state never
        ' remains.
        dvNotApproveBatch.InnerHtml = strHtml.ToString
    End Sub

    ''' <summary>
    ''' Lists unapproved documents grouped by document type, with one collapsible panel per type. It
    ''' adds invoice reference and vendor columns to the batch layout. When the result is empty the
    ''' NotApprove container is cleared.
    ''' </summary>
    Public Sub SearchNotApproveDocument(inventoryId As Integer)
        Dim groupAlertDocumentFromOtherInventoryList As List(Of POSInventoryPOROModule.GroupOfAlertDocumentFromOtherInventory_Data) = objInv.ListAlertNotApproveDocument(inventoryId)
        Dim strHtml As New System.Text.StringBuilder

        If groupAlertDocumentFromOtherInventoryList.Count > 0 Then
            For loopDocType As Integer = 0 To groupAlertDocumentFromOtherInventoryList.Count - 1
                strHtml.Append("<div class=""panel"">")
                strHtml.Append("<h3 id=""" & groupAlertDocumentFromOtherInventoryList(loopDocType).DocumentTypeID & """ class=""title jpane-toggler"">")
                strHtml.Append("<span>" & groupAlertDocumentFromOtherInventoryList(loopDocType).DocumentTypeName & " (" & groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList.Count & ")</span></h3>")
                strHtml.Append("<div class=""jpane-slider"">")
                strHtml.Append("<table class=""adminlist"">")
                strHtml.Append("<thead>")
                strHtml.Append("<tr>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append("<strong>#</strong>")
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblDocumentNumber.Text)
                strHtml.Append("</td>")

                strHtml.Append("<td class=""title"">")
                ' The header and the row cell below use the same rule. The two transfer types show
                ' the destination inventory, and all other types show the source inventory.
                Select Case groupAlertDocumentFromOtherInventoryList(loopDocType).DocumentTypeID
                    Case POSInventoryPOROModule.ObjectType.Tranfer, POSInventoryPOROModule.ObjectType.TransferWithCost
                        strHtml.Append(lblToInventory.Text)
                    Case Else
                        strHtml.Append(lblInventory.Text)
                End Select

                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblDocumentDate.Text)
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblInvoiceRef.Text)
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblRemark.Text)
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblVendor.Text)
                strHtml.Append("</td>")
                strHtml.Append("</tr>")
                strHtml.Append("</thead>")
                strHtml.Append("<tbody>")
                Dim targetWindow As String = ""
                For i As Integer = 0 To groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList.Count - 1
                    ' Monthly, daily and weekly sale documents open in a new tab, and every other
                    ' type opens in the same window.
                    Select Case groupAlertDocumentFromOtherInventoryList(loopDocType).DocumentTypeID
                        Case POSInventoryPOROModule.ObjectType.MonthlySale, POSInventoryPOROModule.ObjectType.DailySale, POSInventoryPOROModule.ObjectType.WeeklySale
                            targetWindow = "target=""_blank"""

                        Case Else
                            targetWindow = ""
                    End Select
                    strHtml.Append("<tr>")
                    strHtml.Append("<td style=""text-align:center;"">" & (i + 1) & ".</td>")
                    ' Both pairs are passed. SetURLNotApprove uses the document pair only when the
                    ' batch ID and batch shop are both 0, and otherwise the batch pair, so a
                    ' document inside a batch links to its batch.
                    strHtml.Append("<td><a " & targetWindow & " href=""" & SetURLNotApprove(groupAlertDocumentFromOtherInventoryList(loopDocType).DocumentTypeID, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentID, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).ShopID, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentBatchID, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentBatchShopID) & """>" & groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentNumber & "</a></td>")
                    ' Same rule as the header: transfers show ToInventoryName, and everything else
                    ' shows FromInventoryName.
                    Select Case groupAlertDocumentFromOtherInventoryList(loopDocType).DocumentTypeID
                        Case POSInventoryPOROModule.ObjectType.Tranfer, POSInventoryPOROModule.ObjectType.TransferWithCost
                            strHtml.Append("<td>" & groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).ToInventoryName & "</td>")
                        Case Else
                            strHtml.Append("<td>" & groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).FromInventoryName & "</td>")
                    End Select

                    strHtml.Append("<td>" & groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentDate.ToString("dd/MM/yyyy", InvC) & "</td>")
                    ' Invoice reference, note and vendor are HTML-encoded before they are inserted
                    ' into the cell.
                    strHtml.Append("<td>" & Server.HtmlEncode(groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).InvoiceRef) & "</td>")
                    strHtml.Append("<td>" & Server.HtmlEncode(groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentNote) & "</td>")
                    strHtml.Append("<td>" & Server.HtmlEncode(groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).VendorName) & "</td>")
                    strHtml.Append("</tr>")
                Next
                strHtml.Append("</tbody>")
                strHtml.Append("</table>")
                strHtml.Append("</div>")
                strHtml.Append("</div>")
            Next
        End If
        ' Always assigned, so the container empties when nothing is pending.
        NotApprove.InnerHtml = strHtml.ToString
    End Sub
    ''' <summary>
    ''' Lists documents grouped by type with an extra action column. The document number links
    ''' through SetURLNotApprove, and the action link is built by SetURLOtherInventory with the
    ''' page's InvId as the inventory ID.
    ''' </summary>
    Public Sub SearchNotRecievePODocument(inventoryId As Integer)
        Dim groupAlertDocumentFromOtherInventoryList As List(Of POSInventoryPOROModule.GroupOfAlertDocumentFromOtherInventory_Data) = objInv.ListAlertNotReceivePODocument(inventoryId)
        Dim strHtml As New System.Text.StringBuilder

        If groupAlertDocumentFromOtherInventoryList.Count > 0 Then
            For loopDocType As Integer = 0 To groupAlertDocumentFromOtherInventoryList.Count - 1
                strHtml.Append("<div class=""panel"">")
                strHtml.Append("<h3 id=""" & groupAlertDocumentFromOtherInventoryList(loopDocType).DocumentTypeID & """ class=""title jpane-toggler"">")
                strHtml.Append("<span>" & groupAlertDocumentFromOtherInventoryList(loopDocType).DocumentTypeName & " (" & groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList.Count & ")</span></h3>")
                strHtml.Append("<div class=""jpane-slider"">")
                strHtml.Append("<table class=""adminlist"">")
                strHtml.Append("<thead>")
                strHtml.Append("<tr>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append("<strong>#</strong>")
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblDocumentNumber.Text)
                strHtml.Append("</td>")

                ' Columns are number, inventory, date, vendor, invoice reference, remark and
                ' action, and the row cells follow the same order.
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblInventory.Text)
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblDocumentDate.Text)
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblVendor.Text)
                strHtml.Append("</td>")
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblInvoiceRef.Text)
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblRemark.Text)
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblNewRODocument.Text)
                strHtml.Append("</td>")
                strHtml.Append("</tr>")
                strHtml.Append("</thead>")
                strHtml.Append("<tbody>")
                For i As Integer = 0 To groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList.Count - 1
                    strHtml.Append("<tr>")
                    strHtml.Append("<td style=""text-align:center;"">" & (i + 1) & ".</td>")

                    ' No target attribute is added here, so every document number opens in the
                    ' same window.
                    strHtml.Append("<td><a href=""" & SetURLNotApprove(groupAlertDocumentFromOtherInventoryList(loopDocType).DocumentTypeID, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentID, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).ShopID, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentBatchID, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentBatchShopID) & """>" & groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentNumber & "</a></td>")
                    strHtml.Append("<td>" & groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).FromInventoryName & "</td>")
                    strHtml.Append("<td>" & groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentDate.ToString("dd/MM/yyyy", InvC) & "</td>")
                    strHtml.Append("<td>" & Server.HtmlEncode(groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).VendorName) & "</td>")
                    strHtml.Append("<td>" & Server.HtmlEncode(groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).InvoiceRef) & "</td>")
                    strHtml.Append("<td>" & Server.HtmlEncode(groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentNote) & "</td>")
                    ' SetURLOtherInventory returns a whole attribute string, such as a space plus
                    ' href="…" or a popup onclick, so it is appended straight after "<a ". The
                    ' link text is the lblClick label.
                    strHtml.Append("<td style=""text-align:center;""><a " & SetURLOtherInventory(groupAlertDocumentFromOtherInventoryList(loopDocType).DocumentTypeID, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentID, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).ShopID, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentStatus, InvId, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).FromInventoryID) & ">" & lblClick.Text & "</a></td>")
                    strHtml.Append("</tr>")
                Next
                strHtml.Append("</tbody>")
                strHtml.Append("</table>")
                strHtml.Append("</div>")
                strHtml.Append("</div>")
            Next
        End If
        ' Replaces the PO container content, leaving it empty when there are no groups.
        PODocument.InnerHtml = strHtml.ToString
    End Sub
    ''' <summary>
    ''' Lists documents from other inventories grouped by type. The number link is built by
    ''' SetURLOtherInventory, using each document's own ToInventoryID rather than the page's InvId.
    ''' </summary>
    Public Sub SearchDocumentFromOtherInventory(inventoryId As Integer)
        Dim groupAlertDocumentFromOtherInventoryList As List(Of POSInventoryPOROModule.GroupOfAlertDocumentFromOtherInventory_Data) = objInv.ListAlertDocumentFromOtherInventory(inventoryId)
        Dim strHtml As New System.Text.StringBuilder

        If groupAlertDocumentFromOtherInventoryList.Count > 0 Then
            For loopDocType As Integer = 0 To groupAlertDocumentFromOtherInventoryList.Count - 1
                strHtml.Append("<div class=""panel"">")
                strHtml.Append("<h3 id=""" & groupAlertDocumentFromOtherInventoryList(loopDocType).DocumentTypeID & """ class=""title jpane-toggler"">")
                strHtml.Append("<span>" & groupAlertDocumentFromOtherInventoryList(loopDocType).DocumentTypeName & " (" & groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList.Count & ")</span></h3>")
                strHtml.Append("<div class=""jpane-slider"">")
                strHtml.Append("<table class=""adminlist"">")
                strHtml.Append("<thead>")
                strHtml.Append("<tr>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append("<strong>#</strong>")
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblDocumentNumberOtherInv.Text)
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblFromInventory.Text)
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblDocumentDateOtherInv.Text)
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblApproveDate.Text)
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblInvoiceRef.Text)
                strHtml.Append("</td>")
                strHtml.Append("<td class=""title"">")
                strHtml.Append(lblRemark.Text)
                strHtml.Append("</td>")
                strHtml.Append("</tr>")
                strHtml.Append("</thead>")
                strHtml.Append("<tbody>")
                For i As Integer = 0 To groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList.Count - 1
                    strHtml.Append("<tr>")
                    strHtml.Append("<td style=""text-align:center;"">" & (i + 1) & ".</td>")

                    ' As in the PO list, the returned text is a complete attribute string, so the
                    ' anchor needs no href of its own.
                    strHtml.Append("<td><a " & SetURLOtherInventory(groupAlertDocumentFromOtherInventoryList(loopDocType).DocumentTypeID, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentID, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).ShopID, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentStatus, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).ToInventoryID, groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).FromInventoryID) & ">" & groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentNumber & "</a></td>")
                    strHtml.Append("<td>" & groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).FromInventoryName & "</td>")
                    strHtml.Append("<td>" & groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentDate.ToString("dd/MM/yyyy", InvC) & "</td>")
                    ' Approval time is shown with seconds on a 24-hour clock, for example
                    ' 14:05:09, also in the invariant culture.
                    strHtml.Append("<td>" & groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).ApproveDateTime.ToString("dd/MM/yyyy HH:mm:ss", InvC) & "</td>")
                    strHtml.Append("<td>" & Server.HtmlEncode(groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).InvoiceRef) & "</td>")
                    strHtml.Append("<td>" & Server.HtmlEncode(groupAlertDocumentFromOtherInventoryList(loopDocType).AlertDocumentList(i).DocumentNote) & "</td>")
                    strHtml.Append("</tr>")
                Next
                strHtml.Append("</tbody>")
                strHtml.Append("</table>")
                strHtml.Append("</div>")
                strHtml.Append("</div>")
            Next
        End If
        ' Always assigned, so an empty result clears the panel.
        OtherBranch.InnerHtml = strHtml.ToString
    End Sub

    ''' <summary>
    ''' Runs for every request, including unauthenticated ones, where the field still holds its
    ''' initial, never-opened connection.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        objCnn.Close()
    End Sub

    ''' <summary>
    ''' Control fields for the page markup; each name must match the ID of a control on the page so
    ''' that ASP.NET can bind it.
    ''' </summary>
    Protected WithEvents menu As Global.UserControl_Menu
    Protected WithEvents cpanel As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblDocumentNumber As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblDocumentDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblDocumentNumberOtherInv As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblFromInventory As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblDocumentDateOtherInv As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblNewRODocument As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblClick As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblRemark As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblInventory As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblToInventory As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblVendor As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblApproveDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblInvoiceRef As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblAlertDocumentBatch As Global.System.Web.UI.WebControls.Label
    Protected WithEvents dvNotApproveBatch As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents pnlAlertDocumentBatch As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblNotApprove As Global.System.Web.UI.WebControls.Label
    Protected WithEvents NotApprove As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblPODocument As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PODocument As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblOtherBranch As Global.System.Web.UI.WebControls.Label
    Protected WithEvents OtherBranch As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Footer1 As Global.UserControl_Footer
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Loads the page texts from Resources\Language02.xml under the application folder in two
    ''' lookups and assigns them to the labels by position. Any exception, such as a missing file or
    ''' too few entries, is swallowed. The labels then keep whatever text they had, and the alert
    ''' tables copy that text into their headers.
    ''' </summary>
    Public Sub SetLanguage()
        'Language
        Try
            Dim langName As String = ""
            Dim dirLang As String = ""
            langName = "Language02.xml"
            dirLang = Request.PhysicalApplicationPath
            dirLang += "\Resources\"
            dirLang += langName

            ' First lookup: positions 0, 1 and 2 give the three section titles. Position 3 goes
            ' through GetLangText with an inline Thai fallback text.
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10011, 2, -1, langID, dirLang)
            lblNotApprove.Text = ListLangData(0).Lang
            lblOtherBranch.Text = ListLangData(1).Lang
            lblPODocument.Text = ListLangData(2).Lang
            lblAlertDocumentBatch.Text = ClsWebInventory.InventoryUtil.GetLangText(ListLangData, 3, "รอบเอกสารที่ยังไม่อนุมัติ")
            ' Second lookup. Position 0 feeds both document-number labels and position 2 both
            ' document-date labels, so the two tables share those texts. Position 10 goes through
            ' GetLangText with the fallback "Ref. No.".
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10011, 3, -1, langID, dirLang)
            lblDocumentNumber.Text = ListLangData(0).Lang
            lblDocumentDate.Text = ListLangData(2).Lang
            lblDocumentNumberOtherInv.Text = ListLangData(0).Lang
            lblFromInventory.Text = ListLangData(1).Lang
            lblDocumentDateOtherInv.Text = ListLangData(2).Lang
            lblNewRODocument.Text = ListLangData(3).Lang
            lblClick.Text = ListLangData(4).Lang
            lblRemark.Text = ListLangData(5).Lang
            lblInventory.Text = ListLangData(6).Lang
            lblToInventory.Text = ListLangData(7).Lang
            lblVendor.Text = ListLangData(8).Lang
            lblApproveDate.Text = ListLangData(9).Lang
            lblInvoiceRef.Text = ClsWebInventory.InventoryUtil.GetLangText(ListLangData, 10, "Ref. No.")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns attribute text rather than a bare URL: a leading space, then href="…" or a popup
    ''' onclick. All direct links use Action=4. For example, document 40 at shop 2, status 1,
    ''' inventory 7 and reference shop 3 give
    ''' "&amp;DocumentID=40&amp;DocumentShopID=2&amp;DocumentStatus=1&amp;InvID=7&amp;RefDocumentShopID=3".
    ''' </summary>
    Public Function SetURLOtherInventory(documentTypeID As Integer, documentID As Integer, documentShopID As Integer, status As Integer, invID As Integer, refDocumentShopID As Integer) As String
        Dim urlTemp As String = "&DocumentID=" & documentID & "&DocumentShopID=" & documentShopID & "&DocumentStatus=" & status & "&InvID=" & invID & "&RefDocumentShopID=" & refDocumentShopID
        Dim dtTmp As DataTable
        Dim reVal As Integer = 0
        Dim targetWindow As String = ""
        Select Case documentTypeID
            Case POSInventoryPOROModule.ObjectType.Order
                ' For orders, the document row's documentheader column picks the receive page. A
                ' value of 0 gives ReceiveFromPO.aspx and 1 gives ReceiveFromPO_New.aspx. Any
                ' other value leaves the text empty, so the anchor gets no href. Rows(0) requires
                ' that the document row exists.
                dtTmp = objDB.List("SELECT * FROM document WHERE documentid=" & documentID & " AND shopid=" & documentShopID, objCnn)
                reVal = dtTmp.Rows(0)("documentheader")
                If reVal = 0 Then
                    targetWindow = " href=""Inventory/ReceiveFromPO.aspx?Action=4&DocumentTypeID=2" & pms_url & urlTemp & """"
                ElseIf reVal = 1 Then
                    targetWindow = " href=""Inventory/ReceiveFromPO_New.aspx?Action=4&DocumentTypeID=2" & pms_url & urlTemp & """"
                End If
            Case POSInventoryPOROModule.ObjectType.Tranfer
                ' Transfer and transfer-with-cost each open their own receive page. The
                ' DocumentTypeID, RequestDocumentTypeID and TranferDocumentTypeID values are fixed
                ' for each type.
                targetWindow = " href=""Inventory/ReceiveFromTransfer.aspx?Action=4&DocumentTypeID=25&RequestDocumentTypeID=17&TranferDocumentTypeID=3" & pms_url & urlTemp & """"
            Case POSInventoryPOROModule.ObjectType.TransferWithCost
                targetWindow = " href=""Inventory/ReceiveFromTransferWithCostDocument.aspx?Action=4&DocumentTypeID=47&RequestDocumentTypeID=17&TranferDocumentTypeID=46" & pms_url & urlTemp & """"
            Case POSInventoryPOROModule.ObjectType.PurchaseRequest
                targetWindow = " href=""Inventory/PurchaseDocument.aspx?Action=4&DocumentTypeID=63" & pms_url & urlTemp & """"
            ' Document types 17, 502, 506 and 1002 open TranferAndPrepareOrderDocument.aspx in an
            ' 800x600 popup with a scroll bar. href="#" keeps the page in place while onclick
            ' opens the window and focuses it.
            Case 17, 502, 506, 1002
                targetWindow = " href=""#"" onclick=""JavaScript: newWindow = window.open( 'Inventory/TranferAndPrepareOrderDocument.aspx?DocumentTypeID=" & documentTypeID & pms_url & urlTemp & "', '', 'width=800,height=600,toolbar=0,location=0,directories=0,status=0,menuBar=0,scrollBars=1,resizable=1' ); newWindow.focus()"""
            ' PrepareOrder documents open the transfer receive page with the type triple 1001,
            ' 1002 and 1000.
            Case POSInventoryPOROModule.ObjectType.PrepareOrder
                targetWindow = " href=""Inventory/ReceiveFromTransfer.aspx?Action=4&DocumentTypeID=1001&RequestDocumentTypeID=1002&TranferDocumentTypeID=1000" & pms_url & urlTemp & """"
            Case Else
                ' Any unlisted type gets href="#", so the number is shown but the link goes
                ' nowhere.
                targetWindow = " href=""#"""
        End Select

        SetURLOtherInventory = targetWindow
    End Function
    ''' <summary>
    ''' Returns a relative URL only, which callers wrap in href. The batch pair replaces the
    ''' document pair in the query unless both batch values are 0. For example, document 40 at shop
    ''' 2 with batch 0/0 gives "&amp;DocumentID=40&amp;DocumentShopID=2", while batch 9 with batch
    ''' shop 0 gives "&amp;DocumentID=9&amp;DocumentShopID=0".
    ''' </summary>
    Public Function SetURLNotApprove(documentTypeID As Integer, documentID As Integer, documentShopID As Integer, documentBatchID As Integer, documentBatchShopID As Integer) As String
        Dim targetWindow As String = ""
        Dim reVal As Integer = 0
        Dim urlTemp As String = ""
        If documentBatchID = 0 And documentBatchShopID = 0 Then
            urlTemp = "&DocumentID=" & documentID & "&DocumentShopID=" & documentShopID
        Else
            urlTemp = "&DocumentID=" & documentBatchID & "&DocumentShopID=" & documentBatchShopID
        End If
        Dim dtTmp As DataTable
        Select Case documentTypeID
            Case POSInventoryPOROModule.ObjectType.Order
                ' The documentheader lookup always uses the document ID and shop, even when the
                ' query carries the batch pair. A value of 0 gives PurchaseDocument.aspx, 1 gives
                ' PurchaseDocument_New.aspx, and any other value returns an empty string.
                dtTmp = objDB.List("SELECT * FROM document WHERE documentid=" & documentID & " AND shopid=" & documentShopID, objCnn)
                reVal = dtTmp.Rows(0)("documentheader")
                If reVal = 0 Then
                    targetWindow = "Inventory/PurchaseDocument.aspx?Action=2" & pms_url & urlTemp
                ElseIf reVal = 1 Then
                    targetWindow = "Inventory/PurchaseDocument_New.aspx?Action=2" & pms_url & urlTemp
                End If
            Case POSInventoryPOROModule.ObjectType.ReceiveFromPO
                ' Same documentheader rule for received purchase orders: 0 gives
                ' ReceiveFromPO.aspx and 1 gives ReceiveFromPO_New.aspx.
                dtTmp = objDB.List("SELECT * FROM document WHERE documentid=" & documentID & " AND shopid=" & documentShopID, objCnn)
                reVal = dtTmp.Rows(0)("documentheader")
                If reVal = 0 Then
                    targetWindow = "Inventory/ReceiveFromPO.aspx?Action=2" & pms_url & urlTemp
                ElseIf reVal = 1 Then
                    targetWindow = "Inventory/ReceiveFromPO_New.aspx?Action=2" & pms_url & urlTemp
                End If
            Case POSInventoryPOROModule.ObjectType.Tranfer
                ' A single transfer opens TransferDocument.aspx with Action=2. A transfer inside a
                ' batch opens PackingManagement.aspx with Action=6, keeping the same type pair.
                If documentBatchID = 0 And documentBatchShopID = 0 Then
                    targetWindow = "Inventory/TransferDocument.aspx?Action=2&DocumentTypeID=3&RequestDocumentTypeID=17" & pms_url & urlTemp
                Else
                    targetWindow = "Inventory/PackingManagement.aspx?Action=6&DocumentTypeID=3&RequestDocumentTypeID=17" & pms_url & urlTemp
                End If
            Case POSInventoryPOROModule.ObjectType.TransferNotStock
                targetWindow = "Inventory/TransferOutDocument.aspx?Action=2&DocumentTypeID=6&RequestDocumentTypeID=17" & pms_url & urlTemp
            Case POSInventoryPOROModule.ObjectType.MonthlySale
                ' The monthly, daily and weekly stock pages take no Action parameter, only their
                ' fixed DocumentTypeID followed by the shared suffix.
                targetWindow = "Inventory/MonthlyStock.aspx?DocumentTypeID=7&" & pms_url & urlTemp
            Case POSInventoryPOROModule.ObjectType.DailySale
                targetWindow = "Inventory/DailyStock.aspx?DocumentTypeID=24&" & pms_url & urlTemp
            Case POSInventoryPOROModule.ObjectType.WeeklySale
                targetWindow = "Inventory/WeeklyStock.aspx?DocumentTypeID=30&" & pms_url & urlTemp
            Case POSInventoryPOROModule.ObjectType.PrefinishDocument
                targetWindow = "Inventory/PrefinishDocument.aspx?Action=2&DocumentTypeID=12" & pms_url & urlTemp
            Case 17
                ' For type 17 a batch also goes to PackingManagement.aspx, but with Action=2
                ' instead of the Action=6 used by the transfer types.
                If documentBatchID = 0 And documentBatchShopID = 0 Then
                    targetWindow = "Inventory/RequestDocument.aspx?Action=2&DocumentTypeID=17" & pms_url & urlTemp
                Else
                    targetWindow = "Inventory/PackingManagement.aspx?Action=2&DocumentTypeID=17&RequestDocumentTypeID=17" & pms_url & urlTemp
                End If
            Case POSInventoryPOROModule.ObjectType.ReceiveFromTranferStock
                ' ReceiveFromPage chooses between the standard receive page (0) and the compare
                ' page (1). Any other value returns an empty string.
                If ReceiveSetting.ReceiveFromPage = 0 Then
                    targetWindow = "Inventory/ReceiveFromTransfer.aspx?Action=2&DocumentTypeID=25&RequestDocumentTypeID=17&TranferDocumentTypeID=3" & pms_url & urlTemp
                ElseIf ReceiveSetting.ReceiveFromPage = 1 Then
                    targetWindow = "Inventory/ReceiveCompareFromTranfer.aspx?Action=2&DocumentTypeID=25&RequestDocumentTypeID=17&TranferDocumentTypeID=3" & pms_url & urlTemp
                End If
            Case POSInventoryPOROModule.ObjectType.ReceiveOrderStock
                targetWindow = "Inventory/ReceiveFromOrder.aspx?Action=2" & pms_url & urlTemp
            Case POSInventoryPOROModule.ObjectType.TransferWithCost
                targetWindow = "Inventory/TransferWithCostDocument.aspx?Action=2&DocumentTypeID=46&RequestDocumentTypeID=17" & pms_url & urlTemp
            Case POSInventoryPOROModule.ObjectType.ReceiveFromTranferWithCostStock
                targetWindow = "Inventory/ReceiveFromTransferWithCostDocument.aspx?Action=2&DocumentTypeID=47&RequestDocumentTypeID=17&TranferDocumentTypeID=46" & pms_url & urlTemp
            Case POSInventoryPOROModule.ObjectType.PurchaseRequest
                targetWindow = "Inventory/PurchaseRequest.aspx?Action=2" & pms_url & urlTemp
            ' Types 502 and 506 both open RequestDocument.aspx, each with its own DocumentTypeID
            ' and no batch branch.
            Case 502
                targetWindow = "Inventory/RequestDocument.aspx?Action=2&DocumentTypeID=502" & pms_url & urlTemp
            Case 506
                targetWindow = "Inventory/RequestDocument.aspx?Action=2&DocumentTypeID=506" & pms_url & urlTemp
            Case POSInventoryPOROModule.ObjectType.TransferMovingChannel
                ' The moving-channel, pending, POS and prepare-order transfers follow the same
                ' batch rule as plain transfers. Each pairs its type with its own request type:
                ' 55/17, 503/502, 507/506 and 1000/1002.
                If documentBatchID = 0 And documentBatchShopID = 0 Then
                    targetWindow = "Inventory/TransferDocument.aspx?Action=2&DocumentTypeID=55&RequestDocumentTypeID=17" & pms_url & urlTemp
                Else
                    targetWindow = "Inventory/PackingManagement.aspx?Action=6&DocumentTypeID=55&RequestDocumentTypeID=17" & pms_url & urlTemp
                End If

            Case POSInventoryPOROModule.ObjectType.TransferPending
                If documentBatchID = 0 And documentBatchShopID = 0 Then
                    targetWindow = "Inventory/TransferDocument.aspx?Action=2&DocumentTypeID=503&RequestDocumentTypeID=502" & pms_url & urlTemp
                Else
                    targetWindow = "Inventory/PackingManagement.aspx?Action=6&DocumentTypeID=503&RequestDocumentTypeID=502" & pms_url & urlTemp
                End If
            Case POSInventoryPOROModule.ObjectType.TransferPOS
                If documentBatchID = 0 And documentBatchShopID = 0 Then
                    targetWindow = "Inventory/TransferDocument.aspx?Action=2&DocumentTypeID=507&RequestDocumentTypeID=506" & pms_url & urlTemp
                Else
                    targetWindow = "Inventory/PackingManagement.aspx?Action=6&DocumentTypeID=507&RequestDocumentTypeID=506" & pms_url & urlTemp
                End If
            Case POSInventoryPOROModule.ObjectType.PrepareOrder
                If documentBatchID = 0 And documentBatchShopID = 0 Then
                    targetWindow = "Inventory/TransferDocument.aspx?Action=2&DocumentTypeID=1000&RequestDocumentTypeID=1002" & pms_url & urlTemp
                Else
                    targetWindow = "Inventory/PackingManagement.aspx?Action=6&DocumentTypeID=1000&RequestDocumentTypeID=1002" & pms_url & urlTemp
                End If
            Case POSInventoryPOROModule.ObjectType.ReceiveFromPrepareOrder  ' 1001
                ' Same ReceiveFromPage switch as transfer receipts, using the prepare-order type
                ' triple 1001, 1002 and 1000.
                If ReceiveSetting.ReceiveFromPage = 0 Then
                    targetWindow = "Inventory/ReceiveFromTransfer.aspx?Action=2&DocumentTypeID=1001&RequestDocumentTypeID=1002&TranferDocumentTypeID=1000" & pms_url & urlTemp
                ElseIf ReceiveSetting.ReceiveFromPage = 1 Then
                    targetWindow = "Inventory/ReceiveCompareFromTranfer.aspx?Action=2&DocumentTypeID=1001&RequestDocumentTypeID=1002&TranferDocumentTypeID=1000" & pms_url & urlTemp
                End If
            Case Else
                ' Reached only when no named case matched. Types strictly between 100 and 200 open
                ' AddReduceStock.aspx with their own ID, for example 150. 100, 200 and every other
                ' unmatched type return "#".
                If documentTypeID > 100 And documentTypeID < 200 Then
                    targetWindow = "Inventory/AddReduceStock.aspx?Action=2&DocumentTypeID=" & documentTypeID & pms_url & urlTemp
                Else
                    targetWindow = "#"
                End If
        End Select
        ' Assigning to the function name sets the value that is returned when the function ends.
        SetURLNotApprove = targetWindow
    End Function

End Class
