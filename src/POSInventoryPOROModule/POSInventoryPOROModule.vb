Namespace POSInventoryPOROModule
    'Transfer groups, add/reduce document types and the alert lists of one staff member at one inventory.
    Public Class POSInventoryPOROModule
        ''' <summary>
        ''' Every query of the instance runs on this helper and connection. The module neither opens
        ''' nor closes the connection.
        ''' </summary>
        Private ReadOnly objDB As POSMySQL.POSControl.CDBUtil
        Private ReadOnly objCnn As MySqlConnection
        Private ReadOnly langID As Integer

        ''' <summary>
        ''' staffID and invID are not stored, so each alert list method takes the inventory id as an
        ''' argument.
        ''' </summary>
        Public Sub New(objDB As POSMySQL.POSControl.CDBUtil, objCnn As MySqlConnection, staffID As Integer, invID As Integer, langID As Integer)
            Me.objDB = objDB
            Me.objCnn = objCnn
            Me.langID = langID
        End Sub

        'One entry a transfer group in each list, in the same group order.
        Public Sub TransferGroup_ListAllTransferGroupDocument(listRequest As List(Of DocumentTypeFromTransferGroup_Data), listReceive As List(Of DocumentTypeFromTransferGroup_Data),
                                                              listReceiveOrder As List(Of DocumentTypeFromTransferGroup_Data), listTranfer As List(Of DocumentTypeFromTransferGroup_Data),
                                                              ByRef transferDocumentTypeIDs As String)
            ' All document type names are loaded once into a dictionary, so each transfer group
            ' column is named without another query. ToDictionary throws if documenttype repeats
            ' an id.
            Dim names As Dictionary(Of Integer, String) = objDB.List("SELECT DocumentTypeID, IF(@p0 = 2, NameTH, NameEN) AS DocumentTypeName FROM documenttype", objCnn, langID).Rows _
                .Cast(Of DataRow).ToDictionary(Function(row) CInt(row("DocumentTypeID")), Function(row) CStr(row("DocumentTypeName")))
            ' Rows are read in TransferGroupID order, so index n of each of the four lists belongs
            ' to the same group.
            For Each row As DataRow In objDB.List("SELECT * FROM transfergroup ORDER BY TransferGroupID", objCnn).Rows
                ' The column value converts implicitly to Integer, so a null column fails here. An
                ' id that is absent from documenttype makes the dictionary lookup in DocumentType
                ' throw KeyNotFoundException.
                listRequest.Add(DocumentType(row("RequestDocumentTypeID"), names))
                listReceive.Add(DocumentType(row("ReceiveDocumentTypeID"), names))
                listReceiveOrder.Add(DocumentType(row("ReceiveOrderDocumentTypeID"), names))
                listTranfer.Add(DocumentType(row("TransferDocumentTypeID"), names))
            Next
            ' The lists are appended to and never cleared, so entries the caller added earlier
            ' stay first and also appear in the joined ids. For example, transfer types 3 and 46
            ' give "3,46".
            transferDocumentTypeIDs = String.Join(",", listTranfer.Select(Function(docType) docType.DocumentTypeID))
        End Sub

        Private Function DocumentType(documentTypeID As Integer, names As Dictionary(Of Integer, String)) As DocumentTypeFromTransferGroup_Data
            Return New DocumentTypeFromTransferGroup_Data With {.DocumentTypeID = documentTypeID, .DocumentTypeName = names(documentTypeID)}
        End Function

        'Each add/reduce document type (101 to 199) with no property row gets its default one.
        Public Sub AddReduce_CheckAndAutoAddDocumentTypeProperty()
            ' This is one INSERT ... SELECT that skips types which already have a row, so a second
            ' call adds nothing. Example: if types 101 and 102 exist and only 101 has a row with
            ' value 5, a row for 102 is added with the column default and 101 keeps 5. The tests
            ' expect the result "101:5,102:0".
            objDB.Execute("INSERT INTO documenttypeproperty (DocumentTypeID) SELECT DocumentTypeID FROM documenttype" &
                          " WHERE DocumentTypeID BETWEEN @p0 AND @p1 AND DocumentTypeID NOT IN (SELECT DocumentTypeID FROM documenttypeproperty)", objCnn, 101, 199)
        End Sub

        ''' <summary>
        ''' Returns the batches with BatchStatus 1 whose ShopID is invID, grouped by batch type,
        ''' each group in batch date then id order.
        ''' </summary>
        Public Function ListAlertNotApproveDocumentBatch(invID As Integer) As List(Of GroupOfAlertDocumentBatch_Data)
            Dim groups As New List(Of GroupOfAlertDocumentBatch_Data)
            Dim dt As DataTable = objDB.List("SELECT b.BatchTypeID, IF(@p0 = 2, t.NameTH, t.NameEN) AS BatchTypeName, b.DocumentBatchID, b.ShopID, b.BatchNumber," &
                                             " i.InventoryName, b.BatchDate, b.BatchNote FROM documentbatch b" &
                                             " INNER JOIN documenttype t ON t.DocumentTypeID = b.BatchTypeID INNER JOIN inventory i ON i.InventoryID = b.InventoryID" &
                                             " WHERE b.ShopID = @p1 AND b.BatchStatus = 1 ORDER BY b.BatchTypeID, b.BatchDate, b.DocumentBatchID", objCnn, langID, invID)
            For Each row As DataRow In dt.Rows
                ' Rows are sorted by BatchTypeID first, so each type forms one run, and a new
                ' group starts when the type changes.
                If groups.Count = 0 OrElse groups.Last.BatchTypeID <> row("BatchTypeID") Then
                    groups.Add(New GroupOfAlertDocumentBatch_Data With {.BatchTypeID = row("BatchTypeID"), .BatchTypeName = row("BatchTypeName")})
                End If
                ' No column is checked for DBNull here, so each selected column needs a value or
                ' the conversion throws.
                groups.Last.AlertDocumentBatchList.Add(New AlertDocumentBatch_Data With {.DocumentBatchID = row("DocumentBatchID"), .ShopID = row("ShopID"),
                    .BatchNumber = row("BatchNumber"), .InventoryName = row("InventoryName"), .BatchDate = row("BatchDate"), .BatchNote = row("BatchNote")})
            Next
            Return groups
        End Function

        'The inventory's documents not yet approved.
        Public Function ListAlertNotApproveDocument(invID As Integer) As List(Of GroupOfAlertDocumentFromOtherInventory_Data)
            ' @p1 binds invID and selects documents of this inventory with status 1.
            Return ListAlertDocument("d.ShopID = @p1 AND d.DocumentStatus = 1", invID)
        End Function

        'Documents approved at other inventories and sent to this one, not yet received.
        Public Function ListAlertDocumentFromOtherInventory(invID As Integer) As List(Of GroupOfAlertDocumentFromOtherInventory_Data)
            ' @p1 appears twice and binds invID both times. The condition selects documents that
            ' target this inventory but belong to another one, with status 2 and ReceiveStatus 0.
            Return ListAlertDocument("d.ToInventoryID = @p1 AND d.ShopID <> @p1 AND d.DocumentStatus = 2 AND d.ReceiveStatus = 0", invID)
        End Function

        'Approved purchase orders not yet received; invID -1 takes every inventory.
        Public Function ListAlertNotReceivePODocument(invID As Integer) As List(Of GroupOfAlertDocumentFromOtherInventory_Data)
            ' ObjectType.Order binds as @p1 and invID as @p2. For example, invID -1 makes "@p2 =
            ' -1" true, which drops the ShopID filter so orders of all inventories are listed.
            Return ListAlertDocument("d.DocumentTypeID = @p1 AND d.DocumentStatus = 2 AND d.ReceiveStatus = 0 AND (@p2 = -1 OR d.ShopID = @p2)", ObjectType.Order, invID)
        End Function

        'The documents that fit the condition, grouped by document type; the condition's values are @p1, @p2, ...
        Private Function ListAlertDocument(condition As String, ParamArray values() As Object) As List(Of GroupOfAlertDocumentFromOtherInventory_Data)
            Dim groups As New List(Of GroupOfAlertDocumentFromOtherInventory_Data)
            ' The LEFT JOINs with IFNULL turn a missing owner inventory, target inventory or
            ' vendor into an empty name. The INNER JOIN on documenttype drops documents whose type
            ' has no row there.
            Dim dt As DataTable = objDB.List("SELECT d.DocumentTypeID, IF(@p0 = 2, t.NameTH, t.NameEN) AS DocumentTypeName, d.DocumentID, d.ShopID, d.DocumentBatchID," &
                                             " d.DocumentBatchShopID, d.DocumentNumber, d.DocumentStatus, d.ToInventoryID, d.DocumentDate, d.ApproveDateTime, d.InvoiceRef, d.DocumentNote," &
                                             " IFNULL(fi.InventoryName, '') AS FromInventoryName, IFNULL(ti.InventoryName, '') AS ToInventoryName, IFNULL(v.VendorName, '') AS VendorName" &
                                             " FROM document d INNER JOIN documenttype t ON t.DocumentTypeID = d.DocumentTypeID" &
                                             " LEFT JOIN inventory fi ON fi.InventoryID = d.ShopID LEFT JOIN inventory ti ON ti.InventoryID = d.ToInventoryID" &
                                             " LEFT JOIN vendor v ON v.VendorID = d.VendorID" &
                                             " WHERE " & condition & " ORDER BY d.DocumentTypeID, d.DocumentDate, d.DocumentID", objCnn, {CObj(langID)}.Concat(values).ToArray)
            For Each row As DataRow In dt.Rows
                ' A group is added whenever the document type changes, which relies on the ORDER
                ' BY starting with DocumentTypeID.
                If groups.Count = 0 OrElse groups.Last.DocumentTypeID <> row("DocumentTypeID") Then
                    groups.Add(New GroupOfAlertDocumentFromOtherInventory_Data With {.DocumentTypeID = row("DocumentTypeID"), .DocumentTypeName = row("DocumentTypeName")})
                End If
                groups.Last.AlertDocumentList.Add(New AlertDocument_Data With {.DocumentID = row("DocumentID"), .ShopID = row("ShopID"),
                    .DocumentBatchID = row("DocumentBatchID"), .DocumentBatchShopID = row("DocumentBatchShopID"), .DocumentNumber = row("DocumentNumber"),
                    .DocumentStatus = row("DocumentStatus"), .FromInventoryID = row("ShopID"), .FromInventoryName = row("FromInventoryName"),
                    .ToInventoryID = row("ToInventoryID"), .ToInventoryName = row("ToInventoryName"), .DocumentDate = row("DocumentDate"),
                    .ApproveDateTime = If(IsDBNull(row("ApproveDateTime")), Nothing, row("ApproveDateTime")),
                    .InvoiceRef = row("InvoiceRef"), .DocumentNote = row("DocumentNote"), .VendorName = row("VendorName")})
            Next
            Return groups
        End Function
    End Class
End Namespace
