Namespace POSInventoryPOROModule
    ''' <summary>
    ''' Holds one document type read from a transfergroup column, named in the module's language.
    ''' </summary>
    Public Class DocumentTypeFromTransferGroup_Data
        Public DocumentTypeID As Integer
        Public DocumentTypeName As String
    End Class

    Public Class AlertDocumentBatch_Data
        Public DocumentBatchID As Integer
        Public ShopID As Integer
        Public BatchNumber As String
        Public InventoryName As String
        Public BatchDate As Date
        Public BatchNote As String
    End Class

    ''' <summary>
    ''' Holds the not-approved batches of one batch type, as ListAlertNotApproveDocumentBatch builds
    ''' them.
    ''' </summary>
    Public Class GroupOfAlertDocumentBatch_Data
        Public BatchTypeID As Integer
        Public BatchTypeName As String
        Public AlertDocumentBatchList As New List(Of AlertDocumentBatch_Data)
    End Class

    ''' <summary>
    ''' Holds one row of ListAlertDocument. FromInventoryID is copied from the document's ShopID.
    ''' The inventory and vendor names are empty when the joined row is missing. ApproveDateTime
    ''' holds Date's default when the column is null.
    ''' </summary>
    Public Class AlertDocument_Data
        Public DocumentID As Integer
        Public ShopID As Integer
        Public DocumentBatchID As Integer
        Public DocumentBatchShopID As Integer
        Public DocumentNumber As String
        Public DocumentStatus As Integer
        Public FromInventoryID As Integer
        Public FromInventoryName As String
        Public ToInventoryID As Integer
        Public ToInventoryName As String
        Public DocumentDate As Date
        Public ApproveDateTime As Date
        Public InvoiceRef As String
        Public DocumentNote As String
        Public VendorName As String
    End Class

    ''' <summary>
    ''' Holds the documents of one document type, in document date then id order.
    ''' </summary>
    Public Class GroupOfAlertDocumentFromOtherInventory_Data
        Public DocumentTypeID As Integer
        Public DocumentTypeName As String
        Public AlertDocumentList As New List(Of AlertDocument_Data)
    End Class
End Namespace
