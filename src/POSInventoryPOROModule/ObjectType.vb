Namespace POSInventoryPOROModule
    'Document types, and the permission items that the control panel expands by transfer group or setting.
    Public Enum ObjectType
        ''' <summary>
        ''' Order is passed as a document DocumentTypeID in ListAlertNotReceivePODocument, so its
        ''' value has to equal that type's id in documenttype.
        ''' </summary>
        Order = 1
        ReceiveFromPO = 2
        Tranfer = 3
        ReceiveOrderStock = 4
        TransferNotStock = 6
        MonthlySale = 7
        PrefinishDocument = 12
        DailySale = 24
        ReceiveFromTranferStock = 25
        WeeklySale = 30
        TransferWithCost = 46
        ReceiveFromTranferWithCostStock = 47
        TransferMovingChannel = 55
        PurchaseRequest = 63
        TransferPending = 503
        TransferPOS = 507
        PrepareOrder = 1000
        ReceiveFromPrepareOrder = 1001

        ''' <summary>
        ''' These values share one numbering with Permission.ObjectType's 15011 to 15014. The tests
        ''' find the matching panel items by icon names built from them, such as
        ''' images/icon/15002.png and 15003.png.
        ''' </summary>
        GroupInventoryReceive = 15001
        GroupInventoryRequest = 15002
        PrepareOrderNewRound = 15003
        GroupAddReduceTransfer = 15004
        ReportTemplate = 15005
        PurchaseTemplate = 15006
        GroupReceiveCashOrderRequest = 15007
        GroupReceiveCashOrderTranferRequest = 15008
    End Enum
End Namespace
