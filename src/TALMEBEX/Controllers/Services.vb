Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.OperationController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.SignatureCaptureController.Interface.BusinessEntities
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects

Namespace TALMEBEX.Services.Interface

    ''' <summary>
    ''' The server side of the family records.
    ''' </summary>
    Public Interface IClinicServicesProxyService
        Function GetBenefitFamily(ByVal familyId As Guid) As cBenefitFamily
        Sub SaveBenefitFamily(ByVal family As cBenefitFamily)
        Function GetBenefitFamilyIds() As List(Of Guid)
    End Interface

End Namespace

Namespace TALMEBEX.OperationController.Interface.Services

    Public Interface IOperationService
        ''' <summary>
        ''' addBlank puts a blank category first and a blank type first in each category's types;
        ''' activeOnly keeps active categories; currentClinicOnly keeps the signed-in clinic's items.
        ''' </summary>
        Function GetSerializedInventoryCategory(ByVal addBlank As Boolean, ByVal activeOnly As Boolean, ByVal currentClinicOnly As Boolean) As ClientList(Of cSerializedInventoryCategoryReadOnly)
        ''' <summary>
        ''' All categories, with their types and levels.
        ''' </summary>
        Function GetNonSerializedInventoryCategory() As ClientList(Of cNonSerializedInventoryCategoryReadonly)
    End Interface

End Namespace

Namespace TALMEBEX.CodeController.Interface.Services

    Public Interface ICodeService
        Function GetCodeList(ByVal codeType As Integer, ByVal addBlank As Boolean) As cCodeType
        Function GetCodeList(ByVal codeType As Integer, ByVal addBlank As Boolean, ByVal activeOnly As Boolean) As cCodeType
    End Interface

End Namespace

Namespace TALMEBEX.ErrorMessageController.Interface.Services

    Public Interface IErrorMessageService
        ''' <summary>
        ''' A fresh copy on each call: callers format PublicErrorDc in place.
        ''' </summary>
        Function GetErrorMessage(ByVal errorMessageId As Integer) As cErrorMessage
    End Interface

End Namespace

Namespace TALMEBEX.LoginController.Interface.Services

    Public Interface ILoginService
        Function GetStfpID() As Guid
        ''' <summary>
        ''' The signed-in staff's rights on a unit as of a date; Nothing when none.
        ''' </summary>
        Function GetUnitAccess(ByVal unitName As String, ByVal asOf As Date) As IUnitAccess
    End Interface

End Namespace

Namespace TALMEBEX.SystemParameterController.Interface.Services

    Public Interface ISystemParameterService
    End Interface

End Namespace

Namespace TALMEBEX.SignatureCaptureController.Interface.Services

    Public Interface ISignatureCaptureService
        Function GetSignature(ByVal request As SignatureRequest) As SignatureResponse
    End Interface

End Namespace

Namespace TALMEBEX.Services.SystemAdministration

    Public Interface ISystemAdminClinicService
        Function GetSignaturePadTextByCode(ByVal typeCode As String, ByVal languageCode As String) As SignaturePadDatasetEntity
    End Interface

End Namespace

Namespace TALMEBEX.SystemAdminCSProxyService.SystemAdminProxyService

    Public Interface ISystemAdminProxyService
    End Interface

End Namespace
