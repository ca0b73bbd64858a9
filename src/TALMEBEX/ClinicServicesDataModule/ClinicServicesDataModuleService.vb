Imports System.Reflection
Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services
Imports TALMEBEX.Services.Interface

Namespace TALMEBEX.ClinicServicesDataModule

    ''' <summary>
    ''' Holds the family that the clinic-services screens share; loads it from the server and saves
    ''' it back, after which every entity is clean and the deleted lists are empty.
    ''' </summary>
    Public Class ClinicServicesDataModuleService
        Implements IClinicServicesDataModuleService

        Private ReadOnly _proxy As IClinicServicesProxyService
        Private _family As cBenefitFamily

        Public Sub New(<ServiceDependency()> ByVal proxy As IClinicServicesProxyService)
            _proxy = proxy
        End Sub

        Public ReadOnly Property BenefitFamily() As cBenefitFamily Implements IClinicServicesDataModuleService.BenefitFamily
            Get
                Return _family
            End Get
        End Property

        Public ReadOnly Property HeadOfHouseHoldLabel() As String Implements IClinicServicesDataModuleService.HeadOfHouseHoldLabel
            Get
                Return "Head of Household"
            End Get
        End Property

        Public ReadOnly Property HasChanges() As Boolean Implements IClinicServicesDataModuleService.HasChanges
            Get
                Return Walk(_family, False)
            End Get
        End Property

        Public Sub LoadBenefitFamily(ByVal familyId As Guid) Implements IClinicServicesDataModuleService.LoadBenefitFamily
            _family = _proxy.GetBenefitFamily(familyId)
        End Sub

        Public Sub SaveBenefitFamily() Implements IClinicServicesDataModuleService.SaveBenefitFamily
            _proxy.SaveBenefitFamily(_family)
            Walk(_family, True)
        End Sub

        ''' <summary>
        ''' Visits the entity and every entity in its lists. Reports whether any is new or changed or
        ''' any deleted list holds items; with clean, empties the deleted lists and cleans each entity.
        ''' </summary>
        Private Shared Function Walk(ByVal entity As cBusinessEntity, ByVal clean As Boolean) As Boolean
            If entity Is Nothing Then Return False
            Dim changed As Boolean = entity.isNew OrElse entity.isChanged
            If clean Then entity.SetClean()
            For Each prop As PropertyInfo In entity.GetType().GetProperties()
                If prop.PropertyType.IsArray OrElse Not GetType(IList).IsAssignableFrom(prop.PropertyType) OrElse prop.GetIndexParameters().Length > 0 Then Continue For
                Dim list As IList = CType(prop.GetValue(entity, Nothing), IList)
                If list Is Nothing Then Continue For
                If prop.Name.EndsWith("DeletedList") Then
                    changed = changed OrElse list.Count > 0
                    If clean Then list.Clear()
                Else
                    For Each item As Object In list
                        If Walk(TryCast(item, cBusinessEntity), clean) Then changed = True
                    Next
                End If
            Next
            Return changed
        End Function

    End Class

End Namespace
