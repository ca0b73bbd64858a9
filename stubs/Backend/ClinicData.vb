' Stand-in for the clinic server's database: the model of the plain data file clinic-data.json (code tables, inventory,
' error messages, signature pad texts, staff sign-in and rights, family records).
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.OperationController.Interface.BusinessEntities
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects

''' <summary>
''' Everything the clinic server stand-in knows, as read from and written to the data file.
''' </summary>
Public Class ClinicData
    Public Property ClinicId As Guid
    Public Property LocalAgencyId As Guid
    Public Property StaffId As Guid
    Public Property StaffName As String
    Public Property Rights As New ClientList(Of cUnitRight)
    Public Property CodeTypes As New ClientList(Of cCodeType)
    Public Property SerializedCategories As New ClientList(Of cSerializedInventoryCategoryReadOnly)
    Public Property NonSerializedCategories As New ClientList(Of cNonSerializedInventoryCategoryReadonly)
    Public Property ErrorMessages As New ClientList(Of cErrorMessage)
    Public Property SignaturePadTexts As New ClientList(Of SignaturePadDatasetEntity)
    Public Property Families As New ClientList(Of cBenefitFamily)
End Class

''' <summary>
''' The signed-in staff member's rights on one unit (screen).
''' </summary>
Public Class cUnitRight
    Implements IUnitAccess
    Public Property UnitName As String
    Public Property CanAdd As Boolean Implements IUnitAccess.CanAdd
    Public Property CanEdit As Boolean Implements IUnitAccess.CanEdit
    Public Property CanDelete As Boolean Implements IUnitAccess.CanDelete
End Class
