Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.Backend
Imports TALMEBEX.ClinicServicesDataModule
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.OperationController.Interface.Services
Imports TALMEBEX.Services.Interface
Imports TALMEBEX.Services.SystemAdministration
Imports TALMEBEX.SignatureCaptureController.Interface.Services
Imports TALMEBEX.SystemAdminCSProxyService.SystemAdminProxyService
Imports TALMEBEX.SystemParameterController.Interface.Services
Imports TALMEBEX.SystemAdminClinicServices.BFEquipment

''' <summary>
''' The start: the root work item with the services over the clinic server (stand-in) and the
''' signature pad (stand-in), the family loaded, and the BF Equipment screen in the shell window.
''' </summary>
Public Class ShellApplication

    <STAThread()> _
    Public Shared Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        Dim root As WorkItem = CreateWorkItem(If(args.Length > 0, args(0), Nothing))
        Application.Run(OpenShell(root))
    End Sub

    ''' <summary>
    ''' Registers the services over the data file (the one beside the program when dataFile is
    ''' Nothing) and loads its first family into the data-module service.
    ''' </summary>
    Public Shared Function CreateWorkItem(ByVal dataFile As String) As WorkItem
        Dim server As ClinicServer = If(dataFile Is Nothing, New ClinicServer(), New ClinicServer(dataFile))
        Dim root As New WorkItem()
        With root.Services
            .Add(Of IClinicServicesProxyService)(server)
            .Add(Of IOperationService)(server)
            .Add(Of ICodeService)(server)
            .Add(Of IErrorMessageService)(server)
            .Add(Of ILoginService)(server)
            .Add(Of ISystemAdminClinicService)(server)
            .Add(Of ISystemParameterService)(server)
            .Add(Of ISystemAdminProxyService)(server)
            .Add(Of IEntityTranslatorService)(server)
            .Add(Of ISignatureCaptureService)(New SignaturePadDevice(server))
        End With
        Dim dataModule As ClinicServicesDataModuleService = root.Items.AddNew(Of ClinicServicesDataModuleService)()
        root.Services.Add(Of IClinicServicesDataModuleService)(dataModule)
        dataModule.LoadBenefitFamily(server.GetBenefitFamilyIds()(0))
        Return root
    End Function

    ''' <summary>
    ''' Builds the shell and the screen through the work item, so that the presenter is created and
    ''' injected and the subscriptions are registered, and places the screen in the shell.
    ''' </summary>
    Public Shared Function OpenShell(ByVal root As WorkItem) As ShellForm
        Dim shell As ShellForm = root.Items.AddNew(Of ShellForm)()
        shell.ShowView(root.SmartParts.AddNew(Of BFEquipmentView)())
        Return shell
    End Function

End Class
