<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class BFEquipmentView
    Inherits TALMEBEX.ClinicServicesDataModule.BaseClass_ParticipantHeader_Navigator_Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grpSeriInventory = New System.Windows.Forms.GroupBox()
        Me.DtReturnDate = New TALMEBEX.Infrastructure.Control.WICDateTimePicker()
        Me.bsBreastPump = New System.Windows.Forms.BindingSource(Me.components)
        Me.cboReason = New TALMEBEX.Infrastructure.Control.WICComboBox()
        Me.lblReason = New System.Windows.Forms.Label()
        Me.lblContact = New System.Windows.Forms.Label()
        Me.lblRental = New System.Windows.Forms.Label()
        Me.lblRentalCompany = New System.Windows.Forms.Label()
        Me.cboSerialNumber = New TALMEBEX.Infrastructure.Control.WICComboBox()
        Me.cboType = New TALMEBEX.Infrastructure.Control.WICComboBox()
        Me.cboCategory = New TALMEBEX.Infrastructure.Control.WICComboBox()
        Me.lblSerialNumber = New System.Windows.Forms.Label()
        Me.lbCategory = New System.Windows.Forms.Label()
        Me.lblType = New System.Windows.Forms.Label()
        Me.bsbfSupply = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblBfEquipment = New System.Windows.Forms.Label()
        Me.extBase = New TALMEBEX.Infrastructure.Control.WICExtender(Me.components)
        Me.lblContact2 = New System.Windows.Forms.Label()
        Me.lblProofofIdentity = New System.Windows.Forms.Label()
        Me.lblContact1 = New System.Windows.Forms.Label()
        Me.lblContact3 = New System.Windows.Forms.Label()
        Me.txtContact1 = New System.Windows.Forms.TextBox()
        Me.txtContact2 = New System.Windows.Forms.TextBox()
        Me.txtContact3 = New System.Windows.Forms.TextBox()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.lblComment = New System.Windows.Forms.Label()
        Me.lblSerializedReason = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpDocumentation = New System.Windows.Forms.GroupBox()
        Me.cboProof = New TALMEBEX.Infrastructure.Control.WICComboBox()
        Me.grpItemDescription = New System.Windows.Forms.GroupBox()
        Me.cboSerInvReason = New TALMEBEX.Infrastructure.Control.WICComboBox()
        Me.dtDate = New TALMEBEX.Infrastructure.Control.WICDateTimePicker()
        Me.btnAddRow = New System.Windows.Forms.Button()
        Me.btnSignature = New System.Windows.Forms.Button()
        Me.bsSerializedInvItem = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsPregnancy = New System.Windows.Forms.BindingSource(Me.components)
        Me.baseNavigatorBreastPump = New TALMEBEX.Infrastructure.Control.NavigatorUserControl()
        Me.grdNonSerializedItems = New TALMEBEX.Infrastructure.Control.WICDataGridView()
        Me.cboCategoryColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.CboItem = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.hpHelp = New System.Windows.Forms.HelpProvider()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.btnRemoveRow = New System.Windows.Forms.Button()
        CType(Me.bsParticipant, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeader.SuspendLayout()
        Me.grpSeriInventory.SuspendLayout()
        CType(Me.bsBreastPump, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsbfSupply, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDocumentation.SuspendLayout()
        Me.grpItemDescription.SuspendLayout()
        CType(Me.bsSerializedInvItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsPregnancy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdNonSerializedItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'extBase
        '
        Me.extBase.SetNeverResize(Me.lblCategory, False)
        Me.extBase.SetRequired(Me.lblCategory, False)
        '
        'lblCategoryData
        '
        Me.extBase.SetNeverResize(Me.lblCategoryData, False)
        Me.extBase.SetRequired(Me.lblCategoryData, False)
        '
        'lblBFDescriptionData
        '
        Me.extBase.SetNeverResize(Me.lblBFDescriptionData, False)
        Me.extBase.SetRequired(Me.lblBFDescriptionData, False)
        '
        'lblFMInd
        '
        Me.extBase.SetNeverResize(Me.lblFMInd, False)
        Me.extBase.SetRequired(Me.lblFMInd, False)
        Me.ttpLabels.SetToolTip(Me.lblFMInd, "Farmers' Market Eligible")
        '
        'lblFosterInd
        '
        Me.extBase.SetNeverResize(Me.lblFosterInd, False)
        Me.extBase.SetRequired(Me.lblFosterInd, False)
        Me.ttpLabels.SetToolTip(Me.lblFosterInd, "Foster Child")
        '
        'lblHighRiskInd
        '
        Me.extBase.SetNeverResize(Me.lblHighRiskInd, False)
        Me.extBase.SetRequired(Me.lblHighRiskInd, False)
        Me.ttpLabels.SetToolTip(Me.lblHighRiskInd, "High Risk")
        '
        'lblSpecialNeedsInd
        '
        Me.extBase.SetNeverResize(Me.lblSpecialNeedsInd, False)
        Me.extBase.SetRequired(Me.lblSpecialNeedsInd, False)
        Me.ttpLabels.SetToolTip(Me.lblSpecialNeedsInd, "Special Needs")
        '
        'lblInterpreterInd
        '
        Me.extBase.SetNeverResize(Me.lblInterpreterInd, False)
        Me.extBase.SetRequired(Me.lblInterpreterInd, False)
        Me.ttpLabels.SetToolTip(Me.lblInterpreterInd, "Interpreter Needed")
        '
        'lblBreastPumpInd
        '
        Me.extBase.SetNeverResize(Me.lblBreastPumpInd, False)
        Me.extBase.SetRequired(Me.lblBreastPumpInd, False)
        '
        'lblBloodWorkInd
        '
        Me.extBase.SetNeverResize(Me.lblBloodWorkInd, False)
        Me.extBase.SetRequired(Me.lblBloodWorkInd, False)
        '
        'lblMiscarriageInd
        '
        Me.extBase.SetNeverResize(Me.lblMiscarriageInd, False)
        Me.extBase.SetRequired(Me.lblMiscarriageInd, False)
        Me.ttpLabels.SetToolTip(Me.lblMiscarriageInd, "Miscarriage")
        '
        'lblDOB
        '
        Me.extBase.SetNeverResize(Me.lblDOB, False)
        Me.extBase.SetRequired(Me.lblDOB, False)
        '
        'lblDOBData
        '
        Me.extBase.SetNeverResize(Me.lblDOBData, False)
        Me.extBase.SetRequired(Me.lblDOBData, False)
        '
        'lblGAA
        '
        Me.extBase.SetNeverResize(Me.lblGAA, False)
        Me.extBase.SetRequired(Me.lblGAA, False)
        '
        'lblGAAData
        '
        Me.extBase.SetNeverResize(Me.lblGAAData, False)
        Me.extBase.SetRequired(Me.lblGAAData, False)
        '
        'lblWeeksGest
        '
        Me.extBase.SetNeverResize(Me.lblWeeksGest, False)
        Me.extBase.SetRequired(Me.lblWeeksGest, False)
        '
        'lblWeeksGestData
        '
        Me.extBase.SetNeverResize(Me.lblWeeksGestData, False)
        Me.extBase.SetRequired(Me.lblWeeksGestData, False)
        '
        'lblWICStatus
        '
        Me.extBase.SetNeverResize(Me.lblWICStatus, False)
        Me.extBase.SetRequired(Me.lblWICStatus, False)
        '
        'lblWICStatusData
        '
        Me.extBase.SetNeverResize(Me.lblWICStatusData, False)
        Me.extBase.SetRequired(Me.lblWICStatusData, False)
        '
        'lblCertEnd
        '
        Me.extBase.SetNeverResize(Me.lblCertEnd, False)
        Me.extBase.SetRequired(Me.lblCertEnd, False)
        '
        'lblCertEndData
        '
        Me.extBase.SetNeverResize(Me.lblCertEndData, False)
        Me.extBase.SetRequired(Me.lblCertEndData, False)
        '
        'lblLastFB
        '
        Me.extBase.SetNeverResize(Me.lblLastFB, False)
        Me.extBase.SetRequired(Me.lblLastFB, False)
        '
        'lblLastFBData
        '
        Me.extBase.SetNeverResize(Me.lblLastFBData, False)
        Me.extBase.SetRequired(Me.lblLastFBData, False)
        '
        'lblEDD
        '
        Me.extBase.SetNeverResize(Me.lblEDD, False)
        Me.extBase.SetRequired(Me.lblEDD, False)
        '
        'lblAgeData
        '
        Me.extBase.SetNeverResize(Me.lblAgeData, False)
        Me.extBase.SetRequired(Me.lblAgeData, False)
        '
        'lblEDDData
        '
        Me.extBase.SetNeverResize(Me.lblEDDData, False)
        Me.extBase.SetRequired(Me.lblEDDData, False)
        '
        'baseNavigatorUserControl
        '
        Me.baseNavigatorUserControl.BindingSource = Me.bsPregnancy
        Me.baseNavigatorUserControl.MinimumSize = New System.Drawing.Size(790, 25)
        Me.baseNavigatorUserControl.NavigatorAddIsEnabled = False
        Me.baseNavigatorUserControl.NavigatorAddIsUsed = True
        Me.baseNavigatorUserControl.NavigatorDeleteIsEnabled = False
        Me.baseNavigatorUserControl.NavigatorDeleteIsUsed = True
        Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
        Me.baseNavigatorUserControl.NavigatorEditIsUsed = True
        Me.baseNavigatorUserControl.NavigatorLabelText = "Pregnancy Record  Dates"
        '
        'pnlHeader
        '
        Me.pnlHeader.MinimumSize = New System.Drawing.Size(790, 1)
        '
        'lblmodifiedDate
        '
        Me.lblmodifiedDate.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsBreastPump, "LocalModifiedDate", True))
        Me.lblmodifiedDate.Location = New System.Drawing.Point(690, 610)
        Me.extBase.SetNeverResize(Me.lblmodifiedDate, False)
        Me.extBase.SetRequired(Me.lblmodifiedDate, False)
        Me.lblmodifiedDate.Text = ""
        '
        'lblModifiedUser
        '
        Me.lblModifiedUser.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsBreastPump, "ModifiedUserName", True))
        Me.lblModifiedUser.Location = New System.Drawing.Point(10, 610)
        Me.extBase.SetNeverResize(Me.lblModifiedUser, False)
        Me.extBase.SetRequired(Me.lblModifiedUser, False)
        Me.lblModifiedUser.Text = ""
        '
        'txtFocus
        '
        Me.extBase.SetCanBeNegative(Me.txtFocus, False)
        Me.extBase.SetIntegerLength(Me.txtFocus, CType(0, Byte))
        Me.extBase.SetValueType(Me.txtFocus, TALMEBEX.Infrastructure.Control.AcceptedType.Alpha)
        '
        'grpSeriInventory
        '
        Me.grpSeriInventory.Controls.Add(Me.DtReturnDate)
        Me.grpSeriInventory.Controls.Add(Me.cboReason)
        Me.grpSeriInventory.Controls.Add(Me.lblReason)
        Me.grpSeriInventory.Controls.Add(Me.lblContact)
        Me.grpSeriInventory.Controls.Add(Me.lblRental)
        Me.grpSeriInventory.Controls.Add(Me.lblRentalCompany)
        Me.grpSeriInventory.Controls.Add(Me.cboSerialNumber)
        Me.grpSeriInventory.Controls.Add(Me.cboType)
        Me.grpSeriInventory.Controls.Add(Me.cboCategory)
        Me.grpSeriInventory.Controls.Add(Me.lblSerialNumber)
        Me.grpSeriInventory.Controls.Add(Me.lbCategory)
        Me.grpSeriInventory.Controls.Add(Me.lblType)
        Me.grpSeriInventory.Location = New System.Drawing.Point(99, 158)
        Me.grpSeriInventory.Name = "grpSeriInventory"
        Me.grpSeriInventory.Size = New System.Drawing.Size(689, 97)
        Me.grpSeriInventory.TabIndex = 301
        Me.grpSeriInventory.TabStop = False
        Me.grpSeriInventory.Text = "Serialized Inventory Issuance "
        '
        'DtReturnDate
        '
        Me.DtReturnDate.CalendarForeColor = System.Drawing.Color.Black
        Me.DtReturnDate.CalendarMonthBackground = System.Drawing.Color.FloralWhite
        Me.DtReturnDate.CanBeNull = True
        Me.DtReturnDate.CustomFormat = "MM/dd/yyyy"
        Me.DtReturnDate.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("NullableValue", Me.bsBreastPump, "SerInvHistoryDueDt", True, System.Windows.Forms.DataSourceUpdateMode.Never))
        Me.DtReturnDate.IncompleteDate = False
        Me.DtReturnDate.Location = New System.Drawing.Point(424, 45)
        Me.DtReturnDate.Name = "DtReturnDate"
        Me.DtReturnDate.ReadOnly = False
        Me.DtReturnDate.Size = New System.Drawing.Size(100, 20)
        Me.DtReturnDate.SuppressValidation = False
        Me.DtReturnDate.TabIndex = 3
        Me.DtReturnDate.UseTime = False
        Me.DtReturnDate.UseUTC = False
        Me.DtReturnDate.UsingShortDate = False
        Me.DtReturnDate.Value = New Date(CType(0, Long))
        '
        'bsBreastPump
        '
        Me.bsBreastPump.AllowNew = True
        Me.bsBreastPump.DataMember = "cBreastPumpList"
        Me.bsBreastPump.DataSource = GetType(TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cPregnancy)
        '
        'cboReason
        '
        Me.cboReason.AllowNull = False
        Me.cboReason.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("SelectedValue", Me.bsBreastPump, "IssueReasonCd", True))
        Me.cboReason.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReason.FormattingEnabled = True
        Me.cboReason.Location = New System.Drawing.Point(424, 71)
        Me.cboReason.MyActiveList = Nothing
        Me.cboReason.MyList = Nothing
        Me.cboReason.Name = "cboReason"
        Me.cboReason.ReadOnly = False
        Me.cboReason.Size = New System.Drawing.Size(259, 21)
        Me.cboReason.TabIndex = 4
        Me.cboReason.Type = TALMEBEX.Infrastructure.Control.AcceptedType.Alpha
        '
        'lblReason
        '
        Me.lblReason.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReason.Location = New System.Drawing.Point(356, 74)
        Me.lblReason.Name = "lblReason"
        Me.extBase.SetNeverResize(Me.lblReason, False)
        Me.extBase.SetRequired(Me.lblReason, False)
        Me.lblReason.Size = New System.Drawing.Size(65, 13)
        Me.lblReason.TabIndex = 424
        Me.lblReason.Text = "Reason"
        Me.lblReason.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblReason.UseMnemonic = False
        '
        'lblContact
        '
        Me.lblContact.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContact.Location = New System.Drawing.Point(300, 49)
        Me.lblContact.Name = "lblContact"
        Me.extBase.SetNeverResize(Me.lblContact, False)
        Me.extBase.SetRequired(Me.lblContact, False)
        Me.lblContact.Size = New System.Drawing.Size(119, 13)
        Me.lblContact.TabIndex = 423
        Me.lblContact.Text = "Contact / Return Date"
        Me.lblContact.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblContact.UseMnemonic = False
        '
        'lblRental
        '
        Me.lblRental.AutoEllipsis = True
        Me.lblRental.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsBreastPump, "RentalCompany", True))
        Me.lblRental.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRental.Location = New System.Drawing.Point(422, 24)
        Me.lblRental.Name = "lblRental"
        Me.extBase.SetNeverResize(Me.lblRental, False)
        Me.extBase.SetRequired(Me.lblRental, False)
        Me.lblRental.Size = New System.Drawing.Size(252, 13)
        Me.lblRental.TabIndex = 421
        Me.lblRental.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblRental.UseMnemonic = False
        '
        'lblRentalCompany
        '
        Me.lblRentalCompany.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRentalCompany.Location = New System.Drawing.Point(328, 24)
        Me.lblRentalCompany.Name = "lblRentalCompany"
        Me.extBase.SetNeverResize(Me.lblRentalCompany, False)
        Me.extBase.SetRequired(Me.lblRentalCompany, False)
        Me.lblRentalCompany.Size = New System.Drawing.Size(93, 13)
        Me.lblRentalCompany.TabIndex = 420
        Me.lblRentalCompany.Text = "Rental Company:"
        Me.lblRentalCompany.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblRentalCompany.UseMnemonic = False
        '
        'cboSerialNumber
        '
        Me.cboSerialNumber.AllowNull = False
        Me.cboSerialNumber.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("SelectedValue", Me.bsBreastPump, "ItemId", True))
        Me.cboSerialNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSerialNumber.FormattingEnabled = True
        Me.cboSerialNumber.Location = New System.Drawing.Point(90, 70)
        Me.cboSerialNumber.MyActiveList = Nothing
        Me.cboSerialNumber.MyList = Nothing
        Me.cboSerialNumber.Name = "cboSerialNumber"
        Me.cboSerialNumber.ReadOnly = False
        Me.cboSerialNumber.Size = New System.Drawing.Size(201, 21)
        Me.cboSerialNumber.TabIndex = 2
        Me.cboSerialNumber.Type = TALMEBEX.Infrastructure.Control.AcceptedType.Alpha
        '
        'cboType
        '
        Me.cboType.AllowNull = False
        Me.cboType.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("SelectedValue", Me.bsBreastPump, "TypeId", True))
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.FormattingEnabled = True
        Me.cboType.Location = New System.Drawing.Point(90, 46)
        Me.cboType.MyActiveList = Nothing
        Me.cboType.MyList = Nothing
        Me.cboType.Name = "cboType"
        Me.cboType.ReadOnly = False
        Me.cboType.Size = New System.Drawing.Size(201, 21)
        Me.cboType.TabIndex = 1
        Me.cboType.Type = TALMEBEX.Infrastructure.Control.AcceptedType.Alpha
        '
        'cboCategory
        '
        Me.cboCategory.AllowNull = False
        Me.cboCategory.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("SelectedValue", Me.bsBreastPump, "SerCategoryId", True))
        Me.cboCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCategory.FormattingEnabled = True
        Me.cboCategory.Location = New System.Drawing.Point(90, 20)
        Me.cboCategory.MyActiveList = Nothing
        Me.cboCategory.MyList = Nothing
        Me.cboCategory.Name = "cboCategory"
        Me.cboCategory.ReadOnly = False
        Me.cboCategory.Size = New System.Drawing.Size(201, 21)
        Me.cboCategory.TabIndex = 0
        Me.cboCategory.Type = TALMEBEX.Infrastructure.Control.AcceptedType.Alpha
        '
        'lblSerialNumber
        '
        Me.lblSerialNumber.ForeColor = System.Drawing.Color.Black
        Me.lblSerialNumber.Location = New System.Drawing.Point(3, 74)
        Me.lblSerialNumber.Name = "lblSerialNumber"
        Me.extBase.SetNeverResize(Me.lblSerialNumber, False)
        Me.extBase.SetRequired(Me.lblSerialNumber, False)
        Me.lblSerialNumber.Size = New System.Drawing.Size(85, 13)
        Me.lblSerialNumber.TabIndex = 53
        Me.lblSerialNumber.Text = "Serial Number"
        Me.lblSerialNumber.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSerialNumber.UseMnemonic = False
        '
        'lbCategory
        '
        Me.lbCategory.AutoSize = True
        Me.lbCategory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbCategory.Location = New System.Drawing.Point(35, 24)
        Me.lbCategory.Name = "lbCategory"
        Me.extBase.SetNeverResize(Me.lbCategory, False)
        Me.extBase.SetRequired(Me.lbCategory, False)
        Me.lbCategory.Size = New System.Drawing.Size(52, 13)
        Me.lbCategory.TabIndex = 52
        Me.lbCategory.Text = "Category"
        Me.lbCategory.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbCategory.UseMnemonic = False
        '
        'lblType
        '
        Me.lblType.ForeColor = System.Drawing.Color.Black
        Me.lblType.Location = New System.Drawing.Point(42, 50)
        Me.lblType.Name = "lblType"
        Me.extBase.SetNeverResize(Me.lblType, False)
        Me.extBase.SetRequired(Me.lblType, False)
        Me.lblType.Size = New System.Drawing.Size(46, 13)
        Me.lblType.TabIndex = 50
        Me.lblType.Text = "Type"
        Me.lblType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblType.UseMnemonic = False
        '
        'bsbfSupply
        '
        Me.bsbfSupply.AllowNew = True
        Me.bsbfSupply.DataMember = "cBFSupplyList"
        Me.bsbfSupply.DataSource = GetType(TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cBreastPump)
        '
        'lblBfEquipment
        '
        Me.lblBfEquipment.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.lblBfEquipment.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBfEquipment.Location = New System.Drawing.Point(101, 269)
        Me.lblBfEquipment.Name = "lblBfEquipment"
        Me.extBase.SetNeverResize(Me.lblBfEquipment, False)
        Me.extBase.SetRequired(Me.lblBfEquipment, False)
        Me.lblBfEquipment.Size = New System.Drawing.Size(648, 13)
        Me.lblBfEquipment.TabIndex = 403
        Me.lblBfEquipment.Text = "Non - Serialized Items"
        Me.lblBfEquipment.UseMnemonic = False
        '
        'lblContact2
        '
        Me.lblContact2.ForeColor = System.Drawing.Color.Black
        Me.lblContact2.Location = New System.Drawing.Point(53, 76)
        Me.lblContact2.Name = "lblContact2"
        Me.extBase.SetNeverResize(Me.lblContact2, False)
        Me.extBase.SetRequired(Me.lblContact2, False)
        Me.lblContact2.Size = New System.Drawing.Size(75, 13)
        Me.lblContact2.TabIndex = 53
        Me.lblContact2.Text = "Contact 2"
        Me.lblContact2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblContact2.UseMnemonic = False
        '
        'lblProofofIdentity
        '
        Me.lblProofofIdentity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProofofIdentity.Location = New System.Drawing.Point(21, 24)
        Me.lblProofofIdentity.Name = "lblProofofIdentity"
        Me.extBase.SetNeverResize(Me.lblProofofIdentity, False)
        Me.extBase.SetRequired(Me.lblProofofIdentity, False)
        Me.lblProofofIdentity.Size = New System.Drawing.Size(107, 13)
        Me.lblProofofIdentity.TabIndex = 52
        Me.lblProofofIdentity.Text = "Proof of Identity"
        Me.lblProofofIdentity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblProofofIdentity.UseMnemonic = False
        '
        'lblContact1
        '
        Me.lblContact1.ForeColor = System.Drawing.Color.Black
        Me.lblContact1.Location = New System.Drawing.Point(47, 50)
        Me.lblContact1.Name = "lblContact1"
        Me.extBase.SetNeverResize(Me.lblContact1, False)
        Me.extBase.SetRequired(Me.lblContact1, False)
        Me.lblContact1.Size = New System.Drawing.Size(81, 13)
        Me.lblContact1.TabIndex = 50
        Me.lblContact1.Text = "Contact 1"
        Me.lblContact1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblContact1.UseMnemonic = False
        '
        'lblContact3
        '
        Me.lblContact3.ForeColor = System.Drawing.Color.Black
        Me.lblContact3.Location = New System.Drawing.Point(56, 102)
        Me.lblContact3.Name = "lblContact3"
        Me.extBase.SetNeverResize(Me.lblContact3, False)
        Me.extBase.SetRequired(Me.lblContact3, False)
        Me.lblContact3.Size = New System.Drawing.Size(72, 13)
        Me.lblContact3.TabIndex = 420
        Me.lblContact3.Text = "Contact 3"
        Me.lblContact3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblContact3.UseMnemonic = False
        '
        'txtContact1
        '
        Me.txtContact1.AcceptsReturn = True
        Me.extBase.SetCanBeNegative(Me.txtContact1, False)
        Me.txtContact1.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsBreastPump, "Contact1", True))
        Me.extBase.SetIntegerLength(Me.txtContact1, CType(0, Byte))
        Me.txtContact1.Location = New System.Drawing.Point(142, 47)
        Me.txtContact1.MaxLength = 100
        Me.txtContact1.Name = "txtContact1"
        Me.txtContact1.Size = New System.Drawing.Size(448, 20)
        Me.txtContact1.TabIndex = 9
        Me.extBase.SetValueType(Me.txtContact1, TALMEBEX.Infrastructure.Control.AcceptedType.Alpha)
        '
        'txtContact2
        '
        Me.txtContact2.AcceptsReturn = True
        Me.extBase.SetCanBeNegative(Me.txtContact2, False)
        Me.txtContact2.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsBreastPump, "Contact2", True))
        Me.extBase.SetIntegerLength(Me.txtContact2, CType(0, Byte))
        Me.txtContact2.Location = New System.Drawing.Point(142, 73)
        Me.txtContact2.MaxLength = 100
        Me.txtContact2.Name = "txtContact2"
        Me.txtContact2.Size = New System.Drawing.Size(448, 20)
        Me.txtContact2.TabIndex = 10
        Me.extBase.SetValueType(Me.txtContact2, TALMEBEX.Infrastructure.Control.AcceptedType.Alpha)
        '
        'txtContact3
        '
        Me.txtContact3.AcceptsReturn = True
        Me.extBase.SetCanBeNegative(Me.txtContact3, False)
        Me.txtContact3.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsBreastPump, "Contact3", True))
        Me.extBase.SetIntegerLength(Me.txtContact3, CType(0, Byte))
        Me.txtContact3.Location = New System.Drawing.Point(142, 99)
        Me.txtContact3.MaxLength = 100
        Me.txtContact3.Name = "txtContact3"
        Me.txtContact3.Size = New System.Drawing.Size(448, 20)
        Me.txtContact3.TabIndex = 11
        Me.extBase.SetValueType(Me.txtContact3, TALMEBEX.Infrastructure.Control.AcceptedType.Alpha)
        '
        'txtComment
        '
        Me.txtComment.AcceptsReturn = True
        Me.extBase.SetCanBeNegative(Me.txtComment, False)
        Me.txtComment.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsBreastPump, "SerInvHistoryComment", True))
        Me.extBase.SetIntegerLength(Me.txtComment, CType(0, Byte))
        Me.txtComment.Location = New System.Drawing.Point(77, 48)
        Me.txtComment.MaxLength = 100
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(448, 20)
        Me.txtComment.TabIndex = 14
        Me.extBase.SetValueType(Me.txtComment, TALMEBEX.Infrastructure.Control.AcceptedType.Alpha)
        '
        'lblComment
        '
        Me.lblComment.AutoSize = True
        Me.lblComment.ForeColor = System.Drawing.Color.Black
        Me.lblComment.Location = New System.Drawing.Point(12, 51)
        Me.lblComment.Name = "lblComment"
        Me.extBase.SetNeverResize(Me.lblComment, False)
        Me.extBase.SetRequired(Me.lblComment, False)
        Me.lblComment.Size = New System.Drawing.Size(52, 13)
        Me.lblComment.TabIndex = 53
        Me.lblComment.Text = "Comment"
        Me.lblComment.UseMnemonic = False
        '
        'lblSerializedReason
        '
        Me.lblSerializedReason.AutoSize = True
        Me.lblSerializedReason.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSerializedReason.Location = New System.Drawing.Point(18, 22)
        Me.lblSerializedReason.Name = "lblSerializedReason"
        Me.extBase.SetNeverResize(Me.lblSerializedReason, False)
        Me.extBase.SetRequired(Me.lblSerializedReason, False)
        Me.lblSerializedReason.Size = New System.Drawing.Size(43, 13)
        Me.lblSerializedReason.TabIndex = 52
        Me.lblSerializedReason.Text = "Reason"
        Me.lblSerializedReason.UseMnemonic = False
        '
        'lblDate
        '
        Me.lblDate.ForeColor = System.Drawing.Color.Black
        Me.lblDate.Location = New System.Drawing.Point(328, 25)
        Me.lblDate.Name = "lblDate"
        Me.extBase.SetNeverResize(Me.lblDate, False)
        Me.extBase.SetRequired(Me.lblDate, False)
        Me.lblDate.Size = New System.Drawing.Size(58, 13)
        Me.lblDate.TabIndex = 50
        Me.lblDate.Text = "Date"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblDate.UseMnemonic = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(285, 618)
        Me.Label1.Name = "Label1"
        Me.extBase.SetNeverResize(Me.Label1, False)
        Me.extBase.SetRequired(Me.Label1, False)
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 428
        Me.Label1.UseMnemonic = False
        '
        'grpDocumentation
        '
        Me.grpDocumentation.Controls.Add(Me.txtContact3)
        Me.grpDocumentation.Controls.Add(Me.txtContact2)
        Me.grpDocumentation.Controls.Add(Me.txtContact1)
        Me.grpDocumentation.Controls.Add(Me.lblContact3)
        Me.grpDocumentation.Controls.Add(Me.cboProof)
        Me.grpDocumentation.Controls.Add(Me.lblContact2)
        Me.grpDocumentation.Controls.Add(Me.lblProofofIdentity)
        Me.grpDocumentation.Controls.Add(Me.lblContact1)
        Me.grpDocumentation.Location = New System.Drawing.Point(101, 386)
        Me.grpDocumentation.Name = "grpDocumentation"
        Me.grpDocumentation.Size = New System.Drawing.Size(625, 123)
        Me.grpDocumentation.TabIndex = 310
        Me.grpDocumentation.TabStop = False
        Me.grpDocumentation.Text = "Documentation"
        '
        'cboProof
        '
        Me.cboProof.AllowNull = False
        Me.cboProof.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("SelectedValue", Me.bsBreastPump, "ProofofIdentityCd", True))
        Me.cboProof.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProof.FormattingEnabled = True
        Me.cboProof.Location = New System.Drawing.Point(142, 20)
        Me.cboProof.MyActiveList = Nothing
        Me.cboProof.MyList = Nothing
        Me.cboProof.Name = "cboProof"
        Me.cboProof.ReadOnly = False
        Me.cboProof.Size = New System.Drawing.Size(250, 21)
        Me.cboProof.TabIndex = 8
        Me.cboProof.Type = TALMEBEX.Infrastructure.Control.AcceptedType.Alpha
        '
        'grpItemDescription
        '
        Me.grpItemDescription.Controls.Add(Me.cboSerInvReason)
        Me.grpItemDescription.Controls.Add(Me.dtDate)
        Me.grpItemDescription.Controls.Add(Me.txtComment)
        Me.grpItemDescription.Controls.Add(Me.lblComment)
        Me.grpItemDescription.Controls.Add(Me.lblSerializedReason)
        Me.grpItemDescription.Controls.Add(Me.lblDate)
        Me.grpItemDescription.Location = New System.Drawing.Point(101, 515)
        Me.grpItemDescription.Name = "grpItemDescription"
        Me.grpItemDescription.Size = New System.Drawing.Size(625, 80)
        Me.grpItemDescription.TabIndex = 315
        Me.grpItemDescription.TabStop = False
        Me.grpItemDescription.Text = "Serialized Inventory Item Disposition"
        '
        'cboSerInvReason
        '
        Me.cboSerInvReason.AllowNull = False
        Me.cboSerInvReason.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("SelectedValue", Me.bsBreastPump, "DispositionTransactionTypeCd", True))
        Me.cboSerInvReason.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSerInvReason.FormattingEnabled = True
        Me.cboSerInvReason.Location = New System.Drawing.Point(77, 19)
        Me.cboSerInvReason.MyActiveList = Nothing
        Me.cboSerInvReason.MyList = Nothing
        Me.cboSerInvReason.Name = "cboSerInvReason"
        Me.cboSerInvReason.ReadOnly = False
        Me.cboSerInvReason.Size = New System.Drawing.Size(154, 21)
        Me.cboSerInvReason.TabIndex = 12
        Me.cboSerInvReason.Type = TALMEBEX.Infrastructure.Control.AcceptedType.Alpha
        '
        'dtDate
        '
        Me.dtDate.CalendarForeColor = System.Drawing.Color.Black
        Me.dtDate.CalendarMonthBackground = System.Drawing.Color.FloralWhite
        Me.dtDate.CanBeNull = True
        Me.dtDate.CustomFormat = "MM/dd/yyyy"
        Me.dtDate.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("NullableValue", Me.bsBreastPump, "SerInvHistoryRecordedDt", True, System.Windows.Forms.DataSourceUpdateMode.Never))
        Me.dtDate.IncompleteDate = False
        Me.dtDate.Location = New System.Drawing.Point(394, 22)
        Me.dtDate.Name = "dtDate"
        Me.dtDate.ReadOnly = False
        Me.dtDate.Size = New System.Drawing.Size(100, 20)
        Me.dtDate.SuppressValidation = False
        Me.dtDate.TabIndex = 13
        Me.dtDate.UseTime = False
        Me.dtDate.UseUTC = False
        Me.dtDate.UsingShortDate = False
        Me.dtDate.Value = New Date(CType(0, Long))
        '
        'btnAddRow
        '
        Me.btnAddRow.Location = New System.Drawing.Point(12, 282)
        Me.btnAddRow.Name = "btnAddRow"
        Me.btnAddRow.Size = New System.Drawing.Size(81, 23)
        Me.btnAddRow.TabIndex = 5
        Me.btnAddRow.Text = "&Add Row"
        Me.btnAddRow.UseVisualStyleBackColor = True
        '
        'btnSignature
        '
        Me.btnSignature.Location = New System.Drawing.Point(12, 179)
        Me.btnSignature.Name = "btnSignature"
        Me.btnSignature.Size = New System.Drawing.Size(81, 23)
        Me.btnSignature.TabIndex = 14
        Me.btnSignature.Text = "S&ignature"
        Me.btnSignature.UseVisualStyleBackColor = True
        '
        'bsSerializedInvItem
        '
        Me.bsSerializedInvItem.AllowNew = True
        '
        'bsPregnancy
        '
        Me.bsPregnancy.AllowNew = False
        Me.bsPregnancy.DataMember = "cPregnancyList"
        Me.bsPregnancy.DataSource = GetType(TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cParticipant)
        '
        'baseNavigatorBreastPump
        '
        Me.baseNavigatorBreastPump.AnyError = False
        Me.baseNavigatorBreastPump.BindingSource = Me.bsBreastPump
        Me.baseNavigatorBreastPump.CurrentlyAdding = False
        Me.baseNavigatorBreastPump.CurrentlyEditing = False
        Me.baseNavigatorBreastPump.DateValue = New Date(CType(0, Long))
        Me.baseNavigatorBreastPump.DisplayMember = ""
        Me.baseNavigatorBreastPump.Location = New System.Drawing.Point(0, 127)
        Me.baseNavigatorBreastPump.MychildNavigator = Nothing
        Me.baseNavigatorBreastPump.MyParentNavigator = Nothing
        Me.baseNavigatorBreastPump.Name = "baseNavigatorBreastPump"
        Me.baseNavigatorBreastPump.NavigatorAddIsEnabled = True
        Me.baseNavigatorBreastPump.NavigatorAddIsUsed = True
        Me.baseNavigatorBreastPump.NavigatorDeleteIsEnabled = True
        Me.baseNavigatorBreastPump.NavigatorDeleteIsUsed = True
        Me.baseNavigatorBreastPump.NavigatorEditIsEnabled = True
        Me.baseNavigatorBreastPump.NavigatorEditIsUsed = True
        Me.baseNavigatorBreastPump.NavigatorLabelText = "Record Dates"
        Me.baseNavigatorBreastPump.PenEnabled = False
        Me.baseNavigatorBreastPump.PenVisible = False
        Me.baseNavigatorBreastPump.Size = New System.Drawing.Size(800, 25)
        Me.baseNavigatorBreastPump.TabIndex = 426
        Me.baseNavigatorBreastPump.ValueMember = ""
        '
        'grdNonSerializedItems
        '
        Me.grdNonSerializedItems.AddRowButton = Nothing
        Me.grdNonSerializedItems.AllowUserToAddRows = False
        Me.grdNonSerializedItems.AllowUserToDeleteRows = False
        Me.grdNonSerializedItems.AllowUserToResizeColumns = False
        Me.grdNonSerializedItems.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.MidnightBlue
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.CadetBlue
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.WhiteSmoke
        Me.grdNonSerializedItems.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdNonSerializedItems.AutoGenerateColumns = False
        Me.grdNonSerializedItems.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdNonSerializedItems.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdNonSerializedItems.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.MidnightBlue
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdNonSerializedItems.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.grdNonSerializedItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdNonSerializedItems.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.cboCategoryColumn, Me.CboItem})
        Me.grdNonSerializedItems.DataSource = Me.bsbfSupply
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.MidnightBlue
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.CadetBlue
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdNonSerializedItems.DefaultCellStyle = DataGridViewCellStyle3
        Me.grdNonSerializedItems.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdNonSerializedItems.EnableHeadersVisualStyles = False
        Me.grdNonSerializedItems.GridColor = System.Drawing.SystemColors.Control
        Me.grdNonSerializedItems.Location = New System.Drawing.Point(101, 282)
        Me.grdNonSerializedItems.MultiSelect = False
        Me.grdNonSerializedItems.Name = "grdNonSerializedItems"
        Me.grdNonSerializedItems.RemoveRowButton = Nothing
        Me.grdNonSerializedItems.RowEditing = -1
        Me.grdNonSerializedItems.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdNonSerializedItems.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.grdNonSerializedItems.RowHeadersWidth = 21
        Me.grdNonSerializedItems.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.grdNonSerializedItems.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.grdNonSerializedItems.RowValid = True
        Me.grdNonSerializedItems.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdNonSerializedItems.Size = New System.Drawing.Size(648, 98)
        Me.grdNonSerializedItems.TabIndex = 7
        '
        'cboCategoryColumn
        '
        Me.cboCategoryColumn.DataPropertyName = "CategoryId"
        Me.cboCategoryColumn.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
        Me.cboCategoryColumn.HeaderText = "Category"
        Me.cboCategoryColumn.Name = "cboCategoryColumn"
        '
        'CboItem
        '
        Me.CboItem.DataPropertyName = "NSIT_ID"
        Me.CboItem.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
        Me.CboItem.HeaderText = "Item"
        Me.CboItem.Name = "CboItem"
        Me.CboItem.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CboItem.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'hpHelp
        '
        Me.hpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'btnRemoveRow
        '
        Me.btnRemoveRow.Location = New System.Drawing.Point(12, 307)
        Me.btnRemoveRow.Name = "btnRemoveRow"
        Me.btnRemoveRow.Size = New System.Drawing.Size(81, 23)
        Me.btnRemoveRow.TabIndex = 6
        Me.btnRemoveRow.Text = "&Remove Row"
        Me.btnRemoveRow.UseVisualStyleBackColor = True
        '
        'BFEquipmentView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 640)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnRemoveRow)
        Me.Controls.Add(Me.baseNavigatorBreastPump)
        Me.Controls.Add(Me.btnSignature)
        Me.Controls.Add(Me.btnAddRow)
        Me.Controls.Add(Me.grpItemDescription)
        Me.Controls.Add(Me.grpDocumentation)
        Me.Controls.Add(Me.grdNonSerializedItems)
        Me.Controls.Add(Me.lblBfEquipment)
        Me.Controls.Add(Me.grpSeriInventory)
        Me.HeaderText = "BF Equipment"
        Me.hpHelp.SetHelpKeyword(Me, "/Clinic_Services_Panels/Education_and_Care_Panels/BF_Equipment_Panel.htm")
        Me.hpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.MinimumSize = New System.Drawing.Size(800, 640)
        Me.Name = "BFEquipmentView"
        Me.hpHelp.SetShowHelp(Me, True)
        Me.Controls.SetChildIndex(Me.grpSeriInventory, 0)
        Me.Controls.SetChildIndex(Me.pnlHeader, 0)
        Me.Controls.SetChildIndex(Me.lblmodifiedDate, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedUser, 0)
        Me.Controls.SetChildIndex(Me.txtFocus, 0)
        Me.Controls.SetChildIndex(Me.baseNavigatorUserControl, 0)
        Me.Controls.SetChildIndex(Me.lblBfEquipment, 0)
        Me.Controls.SetChildIndex(Me.grdNonSerializedItems, 0)
        Me.Controls.SetChildIndex(Me.grpDocumentation, 0)
        Me.Controls.SetChildIndex(Me.grpItemDescription, 0)
        Me.Controls.SetChildIndex(Me.btnAddRow, 0)
        Me.Controls.SetChildIndex(Me.btnSignature, 0)
        Me.Controls.SetChildIndex(Me.baseNavigatorBreastPump, 0)
        Me.Controls.SetChildIndex(Me.btnRemoveRow, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        CType(Me.bsParticipant, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeader.ResumeLayout(False)
        Me.grpSeriInventory.ResumeLayout(False)
        Me.grpSeriInventory.PerformLayout()
        CType(Me.bsBreastPump, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsbfSupply, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDocumentation.ResumeLayout(False)
        Me.grpDocumentation.PerformLayout()
        Me.grpItemDescription.ResumeLayout(False)
        Me.grpItemDescription.PerformLayout()
        CType(Me.bsSerializedInvItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsPregnancy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdNonSerializedItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents grpSeriInventory As System.Windows.Forms.GroupBox
    Friend WithEvents cboCategory As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents lblSerialNumber As System.Windows.Forms.Label
    Friend WithEvents lbCategory As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents lblRentalCompany As System.Windows.Forms.Label
    Friend WithEvents cboSerialNumber As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents cboType As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents lblReason As System.Windows.Forms.Label
    Friend WithEvents lblContact As System.Windows.Forms.Label
    Friend WithEvents lblRental As System.Windows.Forms.Label
    Friend WithEvents grdNonSerializedItems As TALMEBEX.Infrastructure.Control.WICDataGridView
    Friend WithEvents lblBfEquipment As System.Windows.Forms.Label
    Friend WithEvents extBase As TALMEBEX.Infrastructure.Control.WICExtender
    Friend WithEvents grpDocumentation As System.Windows.Forms.GroupBox
    Friend WithEvents txtContact1 As System.Windows.Forms.TextBox
    Friend WithEvents lblContact3 As System.Windows.Forms.Label
    Friend WithEvents cboProof As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents lblContact2 As System.Windows.Forms.Label
    Friend WithEvents lblProofofIdentity As System.Windows.Forms.Label
    Friend WithEvents lblContact1 As System.Windows.Forms.Label
    Friend WithEvents txtContact3 As System.Windows.Forms.TextBox
    Friend WithEvents txtContact2 As System.Windows.Forms.TextBox
    Friend WithEvents grpItemDescription As System.Windows.Forms.GroupBox
    Friend WithEvents dtDate As TALMEBEX.Infrastructure.Control.WICDateTimePicker
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents lblComment As System.Windows.Forms.Label
    Friend WithEvents lblSerializedReason As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents btnAddRow As System.Windows.Forms.Button
    Friend WithEvents btnSignature As System.Windows.Forms.Button
    Friend WithEvents bsPregnancy As System.Windows.Forms.BindingSource
    Friend WithEvents bsBreastPump As System.Windows.Forms.BindingSource
    Friend WithEvents bsSerializedInvItem As System.Windows.Forms.BindingSource
    Friend WithEvents baseNavigatorBreastPump As TALMEBEX.Infrastructure.Control.NavigatorUserControl
    Friend WithEvents bsbfSupply As System.Windows.Forms.BindingSource
    Friend WithEvents cboSerInvReason As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents cboReason As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents DtReturnDate As TALMEBEX.Infrastructure.Control.WICDateTimePicker
    Friend WithEvents hpHelp As System.Windows.Forms.HelpProvider
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents btnRemoveRow As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboCategoryColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents CboItem As System.Windows.Forms.DataGridViewComboBoxColumn

End Class
