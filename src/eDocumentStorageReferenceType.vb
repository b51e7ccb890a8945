''' <summary>
''' Names the kinds of record a document storage reference can belong to; None comes first, so it is
''' the default zero value.
''' </summary>
Public Enum eDocumentStorageReferenceType
    None
    Product
    SupplierProduct
    Formula
    MFG_BOM
    MFG_Job
    MFG_Routing
    QA_Scale
    CRM_Notes
    Equipment
    Debtor
    Creditor
    CreditorInvoice
    ServiceJob
    RMS_Record
    Sales_Order
    Debtor_Invoice
    Issues
    Customer_Order
    Assets
    Purchase_Order
    Prompt_Payment
    Stock_Order
End Enum
