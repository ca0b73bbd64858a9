Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services

Namespace TALMEBEX.ClinicServicesDataModule

    ''' <summary>
    ''' Base of the clinic-services screens: a header with the current participant's data and alert
    ''' indicators, the participant navigator (bngPrimary over bsParticipant), a second navigator for
    ''' the screen's own records (baseNavigatorUserControl), and the modified date/user footer.
    ''' </summary>
    Public Class BaseClass_ParticipantHeader_Navigator_Form
        Inherits Form

#Region " Controls "
        Private components As System.ComponentModel.IContainer
        Protected WithEvents bsParticipant As BindingSource
        Protected WithEvents bngPrimary As NavigatorUserControl
        Protected WithEvents baseNavigatorUserControl As NavigatorUserControl
        Protected pnlHeader As Panel
        Protected ttpLabels As ToolTip
        Protected txtFocus As TextBox
        Protected lblmodifiedDate, lblModifiedUser As Label
        Protected lblCategory, lblCategoryData, lblBFDescriptionData, lblDOB, lblDOBData, lblAgeData, lblGAA, lblGAAData, _
            lblWeeksGest, lblWeeksGestData, lblWICStatus, lblWICStatusData, lblCertEnd, lblCertEndData, lblLastFB, lblLastFBData, _
            lblEDD, lblEDDData As Label
        Protected lblFMInd, lblFosterInd, lblHighRiskInd, lblSpecialNeedsInd, lblInterpreterInd, lblBreastPumpInd, _
            lblBloodWorkInd, lblMiscarriageInd As Label
        Private lblHeaderText As Label
#End Region

#Region " Private fields"
        Private _dataModuleService As IClinicServicesDataModuleService
        ''' <summary>
        ''' The participant the header last changed to; Mono raises CurrentChanged twice per change.
        ''' </summary>
        Private _headerParticipant As cParticipant
#End Region

#Region " Protected fields"
        ''' <summary>
        ''' The staff member's rights on the current record, set by the derived screen.
        ''' </summary>
        Protected _canAdd, _canEdit, _canDelete As Boolean
        ''' <summary>
        ''' True while a record is being added or edited, so its changes are validated.
        ''' </summary>
        Protected _enableValidate As Boolean
#End Region

#Region "Initialize"
        Public Sub New()
            InitializeComponent()
        End Sub

        Private Sub InitializeComponent()
            components = New System.ComponentModel.Container()
            bsParticipant = New BindingSource(components)
            ttpLabels = New ToolTip(components)
            pnlHeader = New Panel With {.Location = New Point(0, 0), .Size = New Size(800, 70), .BackColor = SystemColors.ControlLight, _
                                        .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right, .Name = "pnlHeader"}
            pnlHeader.SuspendLayout()
            SuspendLayout()
            ClientSize = New Size(800, 640)

            lblHeaderText = NewLabel("", 6, 4, 0)
            lblHeaderText.Font = New Font(Font.FontFamily, 10.0!, FontStyle.Bold)
            lblCategory = NewLabel("Category:", 6, 28, 0)
            lblCategoryData = NewLabel("", 70, 28, 170)
            lblBFDescriptionData = NewLabel("", 240, 28, 120)
            lblDOB = NewLabel("DOB:", 370, 28, 0)
            lblDOBData = NewLabel("", 405, 28, 70)
            lblAgeData = NewLabel("", 475, 28, 60)
            lblWICStatus = NewLabel("WIC Status:", 545, 28, 0)
            lblWICStatusData = NewLabel("", 615, 28, 170)
            lblCertEnd = NewLabel("Cert End:", 6, 48, 0)
            lblCertEndData = NewLabel("", 70, 48, 70)
            lblLastFB = NewLabel("Last FB:", 150, 48, 0)
            lblLastFBData = NewLabel("", 200, 48, 70)
            lblEDD = NewLabel("EDD:", 290, 48, 0)
            lblEDDData = NewLabel("", 325, 48, 70)
            lblGAA = NewLabel("GAA:", 420, 48, 0)
            lblGAAData = NewLabel("", 455, 48, 50)
            lblWeeksGest = NewLabel("Weeks Gest:", 520, 48, 0)
            lblWeeksGestData = NewLabel("", 595, 48, 50)
            For Each lbl As Label In New Label() {lblBFDescriptionData, lblGAA, lblGAAData, lblWeeksGest, lblWeeksGestData}
                lbl.Visible = False
            Next

            ' Alert indicators, right of the title; only those that apply are shown.
            lblBreastPumpInd = NewIndicator("BP", "Breast Pump Issued", 0)
            lblFMInd = NewIndicator("FM", "Farmers' Market Eligible", 1)
            lblFosterInd = NewIndicator("FC", "Foster Child", 2)
            lblHighRiskInd = NewIndicator("HR", "High Risk", 3)
            lblSpecialNeedsInd = NewIndicator("SN", "Special Needs", 4)
            lblInterpreterInd = NewIndicator("INT", "Interpreter Needed", 5)
            lblBloodWorkInd = NewIndicator("BW", "Blood Work", 6)
            lblMiscarriageInd = NewIndicator("MC", "Miscarriage", 7)

            bngPrimary = New NavigatorUserControl With {.Location = New Point(0, 72), .Size = New Size(800, 25), .Name = "bngPrimary", _
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right, .NavigatorLabelText = "Participant", _
                .NavigatorAddIsUsed = False, .NavigatorEditIsUsed = False, .NavigatorDeleteIsUsed = False, .TabIndex = 1}
            bngPrimary.BindingSource = bsParticipant
            bngPrimary.DisplayMember = "FirstName"
            bngPrimary.ValueMember = "ID"
            baseNavigatorUserControl = New NavigatorUserControl With {.Location = New Point(0, 99), .Size = New Size(800, 25), _
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right, .Name = "baseNavigatorUserControl", .TabIndex = 2}
            bngPrimary.MychildNavigator = baseNavigatorUserControl

            lblModifiedUser = New Label With {.AutoSize = True, .Location = New Point(10, 610), .Name = "lblModifiedUser"}
            lblmodifiedDate = New Label With {.Size = New Size(110, 13), .Location = New Point(690, 610), .Name = "lblmodifiedDate", _
                .TextAlign = ContentAlignment.MiddleRight}
            ' Only takes the focus, so an edited control validates and pushes its value.
            txtFocus = New TextBox With {.Location = New Point(-100, -100), .Size = New Size(1, 20), .TabStop = False, .Name = "txtFocus"}

            Controls.AddRange(New System.Windows.Forms.Control() {pnlHeader, bngPrimary, baseNavigatorUserControl, lblModifiedUser, lblmodifiedDate, txtFocus})
            pnlHeader.ResumeLayout(False)
            ResumeLayout(False)
            PerformLayout()
        End Sub

        ''' <summary>
        ''' A header label; width 0 sizes it to its text.
        ''' </summary>
        Private Function NewLabel(ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer) As Label
            Dim lbl As New Label With {.Text = text, .Location = New Point(x, y), .AutoSize = (width = 0)}
            If width > 0 Then lbl.Size = New Size(width, 15)
            pnlHeader.Controls.Add(lbl)
            Return lbl
        End Function

        Private Function NewIndicator(ByVal text As String, ByVal toolTip As String, ByVal slot As Integer) As Label
            Dim lbl As Label = NewLabel(text, 560 + slot * 28, 4, 26)
            lbl.Font = New Font(Font.FontFamily, 7.0!, FontStyle.Bold)
            lbl.TextAlign = ContentAlignment.MiddleCenter
            lbl.BorderStyle = BorderStyle.FixedSingle
            lbl.BackColor = Color.Gold
            lbl.Visible = False
            ttpLabels.SetToolTip(lbl, toolTip)
            Return lbl
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
            MyBase.Dispose(disposing)
        End Sub
#End Region

#Region "Properties"
        <ServiceDependency()> _
        Public WriteOnly Property DataModuleService() As IClinicServicesDataModuleService
            Set(ByVal value As IClinicServicesDataModuleService)
                _dataModuleService = value
            End Set
        End Property

        ''' <summary>
        ''' The screen's title, shown in the header.
        ''' </summary>
        Public Property HeaderText() As String
            Get
                Return lblHeaderText.Text
            End Get
            Set(ByVal value As String)
                lblHeaderText.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing while no participant is bound.
        ''' </summary>
        Public ReadOnly Property CurrentParticipant() As cParticipant
            Get
                Return TryCast(CurrentOf(bsParticipant), cParticipant)
            End Get
        End Property

        ''' <summary>
        ''' The source's current item. Mono's BindingSource.Current throws while a reset list has not
        ''' moved its position onto the new items yet; .NET has the first item current then.
        ''' </summary>
        Protected Shared Function CurrentOf(ByVal source As BindingSource) As Object
            If source Is Nothing OrElse source.Count = 0 Then Return Nothing
            Return source(Math.Min(Math.Max(source.Position, 0), source.Count - 1))
        End Function
#End Region

#Region "Methods"
        ''' <summary>
        ''' The participants are bound before the derived screen goes on loading.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            BindParticipants()
            MyBase.OnLoad(e)
        End Sub

        ''' <summary>
        ''' Binds bsParticipant to the family's current participants, staying on the same participant
        ''' when the family is reloaded.
        ''' </summary>
        Public Sub BindParticipants()
            Dim currentId As Guid = If(CurrentParticipant Is Nothing, Guid.Empty, CurrentParticipant.ID)
            Dim participants As List(Of cParticipant) = _dataModuleService.BenefitFamily.CurrentParticipants
            bsParticipant.DataSource = participants
            Dim index As Integer = participants.FindIndex(Function(p) p.ID = currentId)
            If index > 0 Then bsParticipant.Position = index
            BindParticipantData()
        End Sub

        ''' <summary>
        ''' Fills the header from the current participant.
        ''' </summary>
        Protected Sub BindParticipantData()
            Dim participant As cParticipant = CurrentParticipant
            If participant Is Nothing Then Return
            lblCategoryData.Text = If(String.IsNullOrEmpty(participant.CategoryDc), participant.CategoryCd, participant.CategoryDc)
            lblDOBData.Text = participant.DOB.ToString("MM/dd/yyyy")
            Dim months As Integer = (Today.Year - participant.DOB.Year) * 12 + Today.Month - participant.DOB.Month - If(Today.Day < participant.DOB.Day, 1, 0)
            lblAgeData.Text = If(months >= 24, String.Format("{0} Yrs", months \ 12), String.Format("{0} Mos", months))
            lblCertEndData.Text = FormatDate(participant.CertEndDt)
            lblLastFBData.Text = FormatDate(participant.LastFoodBenefitDt)
            lblEDDData.Text = FormatDate(participant.EDD)
            UpdateParticipantHeader()
        End Sub

        Private Shared Function FormatDate(ByVal value As Nullable(Of Date)) As String
            Return If(value.HasValue, value.Value.ToString("MM/dd/yyyy"), String.Empty)
        End Function

        ''' <summary>
        ''' Refreshes the WIC status and the indicators, e.g. the breast-pump indicator once the
        ''' participant's outstanding items change.
        ''' </summary>
        Protected Sub UpdateParticipantHeader()
            Dim participant As cParticipant = CurrentParticipant
            If participant Is Nothing Then Return
            lblWICStatusData.Text = participant.FormattedWICStatus
            lblBreastPumpInd.Visible = participant.HasOutstandingSerializedItem
        End Sub

        Private Sub bsParticipant_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsParticipant.CurrentChanged
            If CurrentParticipant Is _headerParticipant Then Return
            _headerParticipant = CurrentParticipant
            BindParticipantData()
            ParticipantHeaderCurrentChanged()
        End Sub

        ''' <summary>
        ''' Runs when the current participant changes, after the header is filled.
        ''' </summary>
        Protected Overridable Sub ParticipantHeaderCurrentChanged()
        End Sub

        Protected Overridable Sub MakeReadOnly(ByVal value As Boolean)
        End Sub
#End Region

#Region "Navigator"
        ''' <summary>
        ''' A move to another participant ends the add or edit; the screen locks its fields on the change.
        ''' </summary>
        Private Sub bngPrimary_DoValidation(ByVal sender As Object, ByVal e As System.EventArgs) Handles bngPrimary.DoValidation
            _enableValidate = False
        End Sub

        Private Sub baseNavigatorUserControl_AddNewItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles baseNavigatorUserControl.AddNewItemClick
            OnAddNewItemClick()
        End Sub

        Private Sub baseNavigatorUserControl_EditItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles baseNavigatorUserControl.EditItemClick
            OnEditItemClick()
        End Sub

        Private Sub baseNavigatorUserControl_MoveNextItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles baseNavigatorUserControl.MoveNextItemClick
            OnMoveNextItemClick()
        End Sub

        Private Sub baseNavigatorUserControl_MovePreviousItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles baseNavigatorUserControl.MovePreviousItemClick
            OnMovePreviousItemClick()
        End Sub

        ''' <summary>
        ''' A new record is validated as it is entered.
        ''' </summary>
        Protected Overridable Sub OnAddNewItemClick()
            _enableValidate = True
        End Sub

        Protected Overridable Sub OnEditItemClick()
            _enableValidate = True
        End Sub

        Protected Overridable Sub OnMoveNextItemClick()
        End Sub

        Protected Overridable Sub OnMovePreviousItemClick()
        End Sub
#End Region

    End Class

End Namespace
