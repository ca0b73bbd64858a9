Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

' Catalog and reference entities: plain classes, no change tracking. New() is a blank entry.

Namespace TALMEBEX.OperationController.Interface.BusinessEntities

    ''' <summary>
    ''' Status is what activeOnly filters on: GetSerializedInventoryCategory drops every category
    ''' whose Status is not "A", and a new entry starts as "A".
    ''' </summary>
    Public Class cSerializedInventoryCategoryReadOnly
        Public Property ID() As Guid
        Public Property Name() As String = String.Empty
        ''' <summary>
        ''' "A" active, "I" inactive.
        ''' </summary>
        Public Property Status() As String = "A"
        ''' <summary>
        ''' Set at construction, so a new category never has Nothing here; the server loops over
        ''' this list and inserts a blank type at its front without a null check.
        ''' </summary>
        Public Property cSerializedInventoryTypeReadOnlyList() As New ClientList(Of cSerializedInventoryTypeReadOnly)
    End Class

    Public Class cSerializedInventoryTypeReadOnly
        Public Property ID() As Guid
        Public Property SIC_ID() As Guid
        Public Property Description() As String = String.Empty
        Public Property Status() As String = "A"
        Public Property cSerializedInventoryItemReadOnlyList() As New ClientList(Of cSerializedInventoryItemReadOnly)
    End Class

    Public Class cSerializedInventoryItemReadOnly
        Public Property ID() As Guid
        Public Property SIT_ID() As Guid
        ''' <summary>
        ''' When currentClinicOnly is set, the server removes every item whose Cln_ID differs from
        ''' the signed-in clinic's ID.
        ''' </summary>
        Public Property Cln_ID() As Guid
        Public Property ProductSerialNr() As String = String.Empty
        Public Property RentalCompany() As String = String.Empty
        ''' <summary>
        ''' After the catalog's own entries, the server appends every family history whose SII_ID
        ''' equals this item's ID, copying only ID, SII_ID, TransactionTypeCd and RecordedDt.
        ''' </summary>
        Public Property cSerializedInventoryItemHistoryReadOnlyList() As New ClientList(Of cSerializedInventoryItemHistoryReadOnly)
    End Class

    Public Class cSerializedInventoryItemHistoryReadOnly
        Public Property ID() As Guid
        ''' <summary>
        ''' Holds the ID of the item this entry belongs to; the server joins family histories to
        ''' items on this value.
        ''' </summary>
        Public Property SII_ID() As Guid
        Public Property TransactionTypeCd() As String = String.Empty
        Public Property RecordedDt() As DateTimeOffset
    End Class

    Public Class cNonSerializedInventoryCategoryReadonly
        Public Property ID() As Guid
        Public Property Name() As String = String.Empty
        ''' <summary>
        ''' Unlike the serialized category, this Status has no default, so a new entry's Status is
        ''' Nothing.
        ''' </summary>
        Public Property Status() As String
        Public Property BFEquipmentIn() As Boolean
        Public Property cNonSerializedInventoryTypeReadonlyList() As New ClientList(Of cNonSerializedInventoryTypeReadonly)
    End Class

    Public Class cNonSerializedInventoryTypeReadonly
        Public Property ID() As Guid
        Public Property NSIC_ID() As Guid
        Public Property Description() As String = String.Empty
        ''' <summary>
        ''' A new type starts with an empty Status, not "A".
        ''' </summary>
        Public Property Status() As String = String.Empty
        Public Property cNonSerializedInventoryLevelReadonlyList() As New ClientList(Of cNonSerializedInventoryLevelReadonly)
    End Class

    ''' <summary>
    ''' Stock of a type at a clinic, or at a local agency when Cln_ID is Guid.Empty.
    ''' </summary>
    Public Class cNonSerializedInventoryLevelReadonly
        Public Property ID() As Guid
        Public Property NSIT_ID() As Guid
        Public Property Cln_ID() As Guid
        Public Property LA_ID() As Guid
    End Class

End Namespace

Namespace TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities

    Public Class cClinicList
        Public Property ID() As Guid
        Public Property Name() As String = String.Empty
    End Class

End Namespace

Namespace TALMEBEX.CodeController.Interface.BusinessEntities

    Public Class cCode
        Public Property AssignedCd() As String = String.Empty
        Public Property LongDc() As String = String.Empty
        ''' <summary>
        ''' With activeOnly, GetCodeList keeps only codes whose Status is "A"; the blank code from
        ''' addBlank is inserted after that filter, so it stays either way.
        ''' </summary>
        Public Property Status() As String = "A"
    End Class

    Public Class cCodeType
        ''' <summary>
        ''' GetCodeList matches on this; an unknown ID gives a cCodeType with that ID and an empty
        ''' list, not Nothing.
        ''' </summary>
        Public Property CodeTypeId() As Integer
        Public Property cCodeList() As New ClientList(Of cCode)
    End Class

End Namespace

Namespace TALMEBEX.ErrorMessageController.Interface.BusinessEntities

    Public Class cErrorMessage
        ''' <summary>
        ''' An ID with no stored message, such as 7, comes back as "Unknown error message 7."
        ''' instead of Nothing.
        ''' </summary>
        Public Property ErrorMessageId() As Integer
        ''' <summary>
        ''' The text shown, which may hold {0} placeholders.
        ''' </summary>
        Public Property PublicErrorDc() As String = String.Empty
    End Class

End Namespace

Namespace TALMEBEX.SignatureCaptureController.Interface.BusinessEntities

    Public Class SignatureRequest
        Public Property SignaturePadText() As String
        Public Property IsEmbeddedControl() As Boolean
        ''' <summary>
        ''' The person types offered to the signer, in order.
        ''' </summary>
        Public Property PersonType() As ClientList(Of String)
        Public Property LanguageCd() As String
        ''' <summary>
        ''' SignatureType and LanguageCd together pick the pad text, compared trimmed and
        ''' case-insensitively; when nothing matches, the response carries no pad text.
        ''' </summary>
        Public Property SignatureType() As String
        ''' <summary>
        ''' The device draws this string on the captured image, above the signature line.
        ''' </summary>
        Public Property Variable() As String
        Public Property Signees() As ClientList(Of String)
    End Class

    Public Class SignatureResponse
        ''' <summary>
        ''' PNG bytes of a 240 by 60 image from the device.
        ''' </summary>
        Public Property ImageCapture() As Byte()
        Public Property ReasonCode() As String
        Public Property PersonType() As String
        Public Property SignaturePadText() As String
        Public Property ErrorMessage() As String
        ''' <summary>
        ''' Comes from the pad text found; Guid.Empty when no text matched the type and language.
        ''' </summary>
        Public Property SPP_ID() As Guid
    End Class

End Namespace

Namespace TALMEBEX.Services.SystemAdministration.BusinessObjects

    ''' <summary>
    ''' A signature pad text of a type and language, with its prompts.
    ''' </summary>
    Public Class SignaturePadDatasetEntity
        Public Property SPP_ID() As Guid
        Public Property TypeCd() As String
        Public Property LanguageCd() As String
        Public Property SignaturePadText() As String
        ''' <summary>
        ''' A new entity holds an empty array here, not Nothing.
        ''' </summary>
        Public Property SignaturePadPromptList() As String() = New String() {}
    End Class

End Namespace
