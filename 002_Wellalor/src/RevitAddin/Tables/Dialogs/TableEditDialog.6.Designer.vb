Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Class TableEditDialog
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub InitializeComponent()
        Me.riLookUpEditSortAttribute = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.riLookUpEditSortOrder = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit5 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridViewAvailableFields = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnAttributeName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.sbCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.sbOK = New DevExpress.XtraEditors.SimpleButton()
        Me.GridControlSelectedFields = New DevExpress.XtraGrid.GridControl()
        Me.GridControlAvailableFields = New DevExpress.XtraGrid.GridControl()
        Me.GridViewSelectedFields = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnSelectedAttributeName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.xtcMain = New DevExpress.XtraTab.XtraTabControl()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.bbiUp = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiTop = New DevExpress.XtraBars.BarButtonItem()
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.bbiAddCalculationAttribute = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiAddSortRule = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiMoveSortRuleUp = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiMoveSortRuleDown = New DevExpress.XtraBars.BarButtonItem()
        Me.BarFilter = New DevExpress.XtraBars.Bar()
        Me.bbiAddFilter = New DevExpress.XtraBars.BarButtonItem()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LookUpEdit_Datasource = New DevExpress.XtraEditors.LookUpEdit()
        Me.LookUpEditSourceFilter = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl_Datasource = New DevExpress.XtraEditors.LabelControl()
        Me.ButtonEdit_TableName = New DevExpress.XtraEditors.ButtonEdit()
        Me.LabelControl_TableName = New DevExpress.XtraEditors.LabelControl()
        Me.ComboBox_Phase = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ComboBox_PhaseFilter = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.XtraTabPageFields = New DevExpress.XtraTab.XtraTabPage()
        Me.GridView_Filters = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RepositoryItemGridLookUpEdit_Filter_Attribute = New DevExpress.XtraEditors.Repository.RepositoryItemGridLookUpEdit()
        Me.columnFilterType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.columnInverted = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.columnCheckValue = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.riLookUpEdit_FilterType_Numbers = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.XtraTabPageSortGroup = New DevExpress.XtraTab.XtraTabPage()
        Me.CheckEditItemize = New DevExpress.XtraEditors.CheckEdit()
        Me.ButtonEditCustomGrandTotalTitle = New DevExpress.XtraEditors.ButtonEdit()
        Me.CheckEditShowGrandTotalCount = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEditShowGrandTotalTitle = New DevExpress.XtraEditors.CheckEdit()
        Me.GridControl_SortGroup = New DevExpress.XtraGrid.GridControl()
        Me.GridColumnSortAttribute = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSortOrder = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit6 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumnShowHeader = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnShowFooterCount = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnShowFooterTitle = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnShowBlankLine = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.XtraTabPageFormat = New DevExpress.XtraTab.XtraTabPage()
        Me.GridColumnFormatBoundAttribute = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFormatIncludedBySheet = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFormatHeaderText = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.riLookUpEditFormatCalculationType = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.XtraTabPageAppearance = New DevExpress.XtraTab.XtraTabPage()
        Me.ceRemoveBorder = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl_Appearance_FooterStyle = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl_Appearance_HeaderStyle = New DevExpress.XtraEditors.LabelControl()
        Me.GridLookUpEdit_Appearence_FooterStyle = New DevExpress.XtraEditors.GridLookUpEdit()
        Me.GridLookUpEdit_GridView_Appearance_FooterStyle = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridLookUpEdit_Appearence_OddRowStyle = New DevExpress.XtraEditors.GridLookUpEdit()
        Me.GridLookUpEdit_GridView_Appearance_OddRowStyle = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LabelControl_Appearance_GroupFooterStyle = New DevExpress.XtraEditors.LabelControl()
        Me.GridLookUpEdit_Appearence_EvenRowStyle = New DevExpress.XtraEditors.GridLookUpEdit()
        Me.GridLookUpEdit_GridView_Appearance_EvenRowStyle = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridLookUpEdit_GridView_Appearance_GroupBlankStyle = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.LabelControl_Appearance_EvenRowStyle = New DevExpress.XtraEditors.LabelControl()
        Me.GridLookUpEdit_Appearence_GroupFooterStyle = New DevExpress.XtraEditors.GridLookUpEdit()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LabelControl_Appearance_OddRowStyle = New DevExpress.XtraEditors.LabelControl()
        Me.GridLookUpEdit_Appearence_GroupHeaderStyle = New DevExpress.XtraEditors.GridLookUpEdit()
        Me.GridLookUpEdit_GridView_Appearance_GroupHeaderStyle = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ceUseStyles = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEdit_AppearanceShowGridlines = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControlHint = New DevExpress.XtraEditors.LabelControl()
        Me.GroupControl_Diagram = New DevExpress.XtraEditors.GroupControl()
        Me.LabelControl_DiagramDescription = New DevExpress.XtraEditors.LabelControl()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.LabelControl_DiagramDatasource = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl_DiagramType = New DevExpress.XtraEditors.LabelControl()
        CType(Me.riLookUpEditSortAttribute, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riLookUpEditSortOrder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewAvailableFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControlSelectedFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpEdit_Datasource.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEdit_TableName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox_Phase.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox_PhaseFilter.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabPageFields.SuspendLayout()
        CType(Me.GridView_Filters, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemGridLookUpEdit_Filter_Attribute, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riLookUpEdit_FilterType_Numbers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabPageSortGroup.SuspendLayout()
        CType(Me.CheckEditItemize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEditCustomGrandTotalTitle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEditShowGrandTotalCount.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEditShowGrandTotalTitle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl_SortGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabPageFormat.SuspendLayout()
        CType(Me.riLookUpEditFormatCalculationType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabPageAppearance.SuspendLayout()
        CType(Me.ceRemoveBorder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLookUpEdit_Appearence_FooterStyle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLookUpEdit_GridView_Appearance_FooterStyle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLookUpEdit_Appearence_OddRowStyle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLookUpEdit_GridView_Appearance_OddRowStyle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLookUpEdit_Appearence_EvenRowStyle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLookUpEdit_GridView_Appearance_EvenRowStyle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLookUpEdit_GridView_Appearance_GroupBlankStyle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLookUpEdit_Appearence_GroupFooterStyle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLookUpEdit_Appearence_GroupHeaderStyle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLookUpEdit_GridView_Appearance_GroupHeaderStyle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceUseStyles.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit_AppearanceShowGridlines.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl_Diagram, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'riLookUpEditSortAttribute
        '
        Me.riLookUpEditSortAttribute.AutoHeight = False
        Me.riLookUpEditSortAttribute.Name = "riLookUpEditSortAttribute"
        '
        'riLookUpEditSortOrder
        '
        Me.riLookUpEditSortOrder.AutoHeight = False
        Me.riLookUpEditSortOrder.Name = "riLookUpEditSortOrder"
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.Caption = "Check"
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'RepositoryItemCheckEdit4
        '
        Me.RepositoryItemCheckEdit4.AutoHeight = False
        Me.RepositoryItemCheckEdit4.Caption = "Check"
        Me.RepositoryItemCheckEdit4.Name = "RepositoryItemCheckEdit4"
        '
        'RepositoryItemCheckEdit5
        '
        Me.RepositoryItemCheckEdit5.AutoHeight = False
        Me.RepositoryItemCheckEdit5.Caption = "Check"
        Me.RepositoryItemCheckEdit5.Name = "RepositoryItemCheckEdit5"
        '
        'GridViewAvailableFields
        '
        Me.GridViewAvailableFields.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnAttributeName})
        Me.GridViewAvailableFields.Name = "GridViewAvailableFields"
        Me.GridViewAvailableFields.OptionsBehavior.Editable = False
        Me.GridViewAvailableFields.OptionsView.ShowGroupPanel = False
        '
        'GridColumnAttributeName
        '
        Me.GridColumnAttributeName.FieldName = "Name"
        Me.GridColumnAttributeName.Name = "GridColumnAttributeName"
        Me.GridColumnAttributeName.Visible = True
        '
        'GridViewSelectedFields
        '
        Me.GridViewSelectedFields.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnSelectedAttributeName})
        Me.GridViewSelectedFields.Name = "GridViewSelectedFields"
        Me.GridViewSelectedFields.OptionsBehavior.Editable = False
        Me.GridViewSelectedFields.OptionsView.ShowGroupPanel = False
        Me.GridColumnSelectedAttributeName.FieldName = "Name"
        Me.GridColumnSelectedAttributeName.Name = "GridColumnSelectedAttributeName"
        Me.GridColumnSelectedAttributeName.Visible = True
        '
        'GridControlAvailableFields
        '
        Me.GridControlAvailableFields.Location = New System.Drawing.Point(8, 19)
        Me.GridControlAvailableFields.MainView = Me.GridViewAvailableFields
        Me.GridControlAvailableFields.Name = "GridControlAvailableFields"
        Me.GridControlAvailableFields.Size = New System.Drawing.Size(400, 440)
        Me.GridControlAvailableFields.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewAvailableFields})
        '
        'xtcMain
        '
        Me.xtcMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.xtcMain.Location = New System.Drawing.Point(0, 30)
        Me.xtcMain.Name = "xtcMain"
        Me.xtcMain.Size = New System.Drawing.Size(1179, 490)
        Me.xtcMain.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPageFields, Me.XtraTabPageSortGroup, Me.XtraTabPageFormat, Me.XtraTabPageAppearance})
        '
        'sbCancel
        '
        Me.sbCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.sbCancel.Location = New System.Drawing.Point(1031, 526)
        Me.sbCancel.MaximumSize = New System.Drawing.Size(72, 22)
        Me.sbCancel.MinimumSize = New System.Drawing.Size(72, 22)
        Me.sbCancel.Name = "sbCancel"
        Me.sbCancel.Size = New System.Drawing.Size(72, 22)
        Me.sbCancel.TabIndex = 16
        Me.sbCancel.Text = "Cancel"
        '
        'sbOK
        '
        Me.sbOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.sbOK.Location = New System.Drawing.Point(953, 526)
        Me.sbOK.Name = "sbOK"
        Me.sbOK.Size = New System.Drawing.Size(72, 22)
        Me.sbOK.TabIndex = 15
        Me.sbOK.Text = "OK"
        '
        'GridControlSelectedFields
        '
        Me.GridControlSelectedFields.Location = New System.Drawing.Point(420, 19)
        Me.GridControlSelectedFields.MainView = Me.GridViewSelectedFields
        Me.GridControlSelectedFields.Name = "GridControlSelectedFields"
        Me.GridControlSelectedFields.Size = New System.Drawing.Size(400, 440)
        Me.GridControlSelectedFields.TabIndex = 0
        Me.GridControlSelectedFields.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewSelectedFields})
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar1, Me.Bar2, Me.Bar3, Me.BarFilter})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbiUp, Me.bbiTop, Me.bbiAddCalculationAttribute, Me.bbiAddFilter, Me.bbiAddSortRule, Me.bbiMoveSortRuleUp, Me.bbiMoveSortRuleDown})
        Me.BarManager1.MainMenu = Me.Bar2
        Me.BarManager1.MaxItemId = 18
        '
        'Bar1
        '
        Me.Bar1.Appearance.Options.UseFont = True
        Me.Bar1.BarName = "Tools"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 1
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Left
        Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiUp), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiTop)})
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.DisableClose = True
        Me.Bar1.OptionsBar.DrawDragBorder = False
        Me.Bar1.OptionsBar.RotateWhenVertical = False
        Me.Bar1.Text = "Tools"
        '
        'bbiUp
        '
        Me.bbiUp.Caption = "Up"
        Me.bbiUp.Id = 4
        Me.bbiUp.Name = "bbiUp"
        '
        'bbiTop
        '
        Me.bbiTop.Caption = "Top"
        Me.bbiTop.Id = 5
        Me.bbiTop.Name = "bbiTop"
        '
        'Bar2
        '
        Me.Bar2.BarName = "Main menu"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.OptionsBar.MultiLine = True
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Main menu"
        '
        'Bar3
        '
        Me.Bar3.BarName = "Add Attribute"
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar3.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAddCalculationAttribute), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAddSortRule), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiMoveSortRuleUp), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiMoveSortRuleDown)})
        Me.Bar3.OptionsBar.RotateWhenVertical = False
        Me.Bar3.Text = "Add Attribute"
        '
        'bbiAddCalculationAttribute
        '
        Me.bbiAddCalculationAttribute.Caption = "Add Calculation Attribute"
        Me.bbiAddCalculationAttribute.Id = 6
        Me.bbiAddCalculationAttribute.Name = "bbiAddCalculationAttribute"
        '
        'bbiAddSortRule
        '
        Me.bbiAddSortRule.Caption = "Add Sort Rule"
        Me.bbiAddSortRule.Id = 8
        Me.bbiAddSortRule.Name = "bbiAddSortRule"
        '
        'bbiMoveSortRuleUp
        '
        Me.bbiMoveSortRuleUp.Caption = "Move Up"
        Me.bbiMoveSortRuleUp.Id = 15
        Me.bbiMoveSortRuleUp.Name = "bbiMoveSortRuleUp"
        '
        'bbiMoveSortRuleDown
        '
        Me.bbiMoveSortRuleDown.Caption = "Move Down"
        Me.bbiMoveSortRuleDown.Id = 16
        Me.bbiMoveSortRuleDown.Name = "bbiMoveSortRuleDown"
        '
        'BarFilter
        '
        Me.BarFilter.BarName = "FilterBar"
        Me.BarFilter.DockCol = 0
        Me.BarFilter.DockRow = 0
        Me.BarFilter.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.BarFilter.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAddFilter)})
        Me.BarFilter.OptionsBar.RotateWhenVertical = False
        Me.BarFilter.Text = "FilterBar"
        '
        'bbiAddFilter
        '
        Me.bbiAddFilter.Caption = "Add Filter"
        Me.bbiAddFilter.Id = 11
        Me.bbiAddFilter.Name = "bbiAddFilter"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(5, 9)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(86, 13)
        Me.LabelControl2.TabIndex = 0
        Me.LabelControl2.Text = "Table Raw data for"
        '
        'LookUpEdit_Datasource
        '
        Me.LookUpEdit_Datasource.EditValue = ""
        Me.LookUpEdit_Datasource.Location = New System.Drawing.Point(97, 6)
        Me.LookUpEdit_Datasource.Name = "LookUpEdit_Datasource"
        Me.LookUpEdit_Datasource.Properties.ShowFooter = False
        Me.LookUpEdit_Datasource.Properties.ShowHeader = False
        Me.LookUpEdit_Datasource.Size = New System.Drawing.Size(141, 20)
        Me.LookUpEdit_Datasource.TabIndex = 1
        '
        'LabelControl_Datasource
        '
        Me.LabelControl_Datasource.Appearance.ForeColor = System.Drawing.Color.Red
        Me.LabelControl_Datasource.Location = New System.Drawing.Point(246, 10)
        Me.LabelControl_Datasource.Name = "LabelControl_Datasource"
        Me.LabelControl_Datasource.Size = New System.Drawing.Size(6, 13)
        Me.LabelControl_Datasource.TabIndex = 2
        Me.LabelControl_Datasource.Text = "*"
        '
        'ButtonEdit_TableName
        '
        Me.ButtonEdit_TableName.Location = New System.Drawing.Point(415, 6)
        Me.ButtonEdit_TableName.Name = "ButtonEdit_TableName"
        Me.ButtonEdit_TableName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ButtonEdit_TableName.Size = New System.Drawing.Size(335, 20)
        Me.ButtonEdit_TableName.TabIndex = 4
        '
        'LabelControl_TableName
        '
        Me.LabelControl_TableName.Appearance.ForeColor = System.Drawing.Color.Red
        Me.LabelControl_TableName.Location = New System.Drawing.Point(401, 9)
        Me.LabelControl_TableName.Name = "LabelControl_TableName"
        Me.LabelControl_TableName.Size = New System.Drawing.Size(8, 13)
        Me.LabelControl_TableName.TabIndex = 3
        Me.LabelControl_TableName.Text = " *"
        '
        'ComboBox_Phase
        '
        Me.ComboBox_Phase.Location = New System.Drawing.Point(805, 6)
        Me.ComboBox_Phase.Name = "ComboBox_Phase"
        Me.ComboBox_Phase.Properties.BeepOnError = False
        Me.ComboBox_Phase.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_Phase.Properties.ValidateOnEnterKey = True
        Me.ComboBox_Phase.Size = New System.Drawing.Size(233, 20)
        Me.ComboBox_Phase.TabIndex = 7
        '
        'ComboBox_PhaseFilter
        '
        Me.ComboBox_PhaseFilter.Location = New System.Drawing.Point(1048, 6)
        Me.ComboBox_PhaseFilter.Name = "ComboBox_PhaseFilter"
        Me.ComboBox_PhaseFilter.Properties.BeepOnError = False
        Me.ComboBox_PhaseFilter.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_PhaseFilter.Properties.ValidateOnEnterKey = True
        Me.ComboBox_PhaseFilter.Size = New System.Drawing.Size(115, 20)
        Me.ComboBox_PhaseFilter.TabIndex = 9
        '
        'XtraTabPageFields
        '
        Me.XtraTabPageFields.Appearance.HeaderActive.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XtraTabPageFields.Appearance.HeaderActive.Options.UseFont = True
        Me.XtraTabPageFields.Controls.Add(Me.GridControlSelectedFields)
        Me.XtraTabPageFields.Controls.Add(Me.GridControlAvailableFields)
        Me.LookUpEditSourceFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.XtraTabPageFields.Controls.Add(Me.LookUpEditSourceFilter)
        Me.XtraTabPageFields.Name = "XtraTabPageFields"
        Me.XtraTabPageFields.Padding = New System.Windows.Forms.Padding(5)
        Me.XtraTabPageFields.Size = New System.Drawing.Size(1168, 570)
        Me.XtraTabPageFields.Text = "Fields"
        '
        'GridView_Filters
        '
        Me.GridView_Filters.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.columnFilterType, Me.columnInverted, Me.columnCheckValue})
        Me.GridView_Filters.Name = "GridView_Filters"
        Me.GridView_Filters.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView_Filters.OptionsBehavior.AllowCopy = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView_Filters.OptionsBehavior.AllowCut = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView_Filters.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView_Filters.OptionsBehavior.AllowIncrementalSearch = False
        Me.GridView_Filters.OptionsBehavior.AllowPixelScrolling = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView_Filters.OptionsCustomization.AllowColumnMoving = False
        Me.GridView_Filters.OptionsCustomization.AllowColumnResizing = False
        Me.GridView_Filters.OptionsMenu.EnableColumnMenu = False
        Me.GridView_Filters.OptionsPrint.UsePrintStyles = False
        Me.GridView_Filters.OptionsView.ShowGroupPanel = False
        Me.GridView_Filters.Appearance.FooterPanel.BackColor = System.Drawing.Color.Transparent
        Me.GridView_Filters.Appearance.FooterPanel.Options.UseBackColor = True
        Me.GridView_Filters.Appearance.GroupPanel.BackColor = System.Drawing.Color.Transparent
        Me.GridView_Filters.Appearance.GroupPanel.ForeColor = System.Drawing.Color.Transparent
        Me.GridView_Filters.Appearance.GroupPanel.Options.UseBackColor = True
        Me.GridView_Filters.Appearance.GroupPanel.Options.UseForeColor = True
        Me.GridView_Filters.Appearance.HeaderPanel.BackColor = System.Drawing.Color.Transparent
        Me.GridView_Filters.Appearance.HeaderPanel.Options.UseBackColor = True
        Me.GridView_Filters.Appearance.Row.BackColor = System.Drawing.Color.Transparent
        Me.GridView_Filters.Appearance.Row.Options.UseBackColor = True
        '
        'RepositoryItemGridLookUpEdit_Filter_Attribute
        '
        Me.RepositoryItemGridLookUpEdit_Filter_Attribute.AutoHeight = False
        Me.RepositoryItemGridLookUpEdit_Filter_Attribute.DisplayMember = "AttributeName"
        Me.RepositoryItemGridLookUpEdit_Filter_Attribute.Name = "RepositoryItemGridLookUpEdit_Filter_Attribute"
        Me.RepositoryItemGridLookUpEdit_Filter_Attribute.PopupView = Me.GridView1
        Me.RepositoryItemGridLookUpEdit_Filter_Attribute.ValueMember = "AttributeName"
        '
        'columnFilterType
        '
        Me.columnFilterType.ColumnEdit = Me.riLookUpEdit_FilterType_Numbers
        Me.columnFilterType.Name = "columnFilterType"
        Me.columnFilterType.Visible = True
        Me.columnFilterType.VisibleIndex = 1
        Me.columnFilterType.Width = 114
        '
        'columnInverted
        '
        Me.columnInverted.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.columnInverted.Name = "columnInverted"
        Me.columnInverted.Visible = True
        Me.columnInverted.VisibleIndex = 2
        Me.columnInverted.Width = 82
        '
        'columnCheckValue
        '
        Me.columnCheckValue.FieldName = "CheckValue"
        Me.columnCheckValue.Name = "columnCheckValue"
        Me.columnCheckValue.Visible = True
        Me.columnCheckValue.VisibleIndex = 3
        '
        'riLookUpEdit_FilterType_Numbers
        '
        Me.riLookUpEdit_FilterType_Numbers.AutoHeight = False
        Me.riLookUpEdit_FilterType_Numbers.Name = "riLookUpEdit_FilterType_Numbers"
        '
        'XtraTabPageSortGroup
        '
        Me.XtraTabPageSortGroup.Appearance.HeaderActive.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XtraTabPageSortGroup.Appearance.HeaderActive.Options.UseFont = True
        Me.XtraTabPageSortGroup.Controls.Add(Me.CheckEditItemize)
        Me.XtraTabPageSortGroup.Controls.Add(Me.ButtonEditCustomGrandTotalTitle)
        Me.XtraTabPageSortGroup.Controls.Add(Me.CheckEditShowGrandTotalCount)
        Me.XtraTabPageSortGroup.Controls.Add(Me.CheckEditShowGrandTotalTitle)
        Me.XtraTabPageSortGroup.Controls.Add(Me.GridControl_SortGroup)
        Me.XtraTabPageSortGroup.Name = "XtraTabPageSortGroup"
        Me.XtraTabPageSortGroup.Size = New System.Drawing.Size(1168, 570)
        Me.XtraTabPageSortGroup.Text = "Sort/Group"
        '
        'CheckEditItemize
        '
        Me.CheckEditItemize.Location = New System.Drawing.Point(6, 453)
        Me.CheckEditItemize.Name = "CheckEditItemize"
        Me.CheckEditItemize.Properties.Caption = "Itemize"
        Me.CheckEditItemize.Size = New System.Drawing.Size(75, 19)
        Me.CheckEditItemize.TabIndex = 3
        '
        'ButtonEditCustomGrandTotalTitle
        '
        Me.ButtonEditCustomGrandTotalTitle.Location = New System.Drawing.Point(98, 526)
        Me.ButtonEditCustomGrandTotalTitle.Name = "ButtonEditCustomGrandTotalTitle"
        Me.ButtonEditCustomGrandTotalTitle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ButtonEditCustomGrandTotalTitle.Size = New System.Drawing.Size(250, 20)
        Me.ButtonEditCustomGrandTotalTitle.TabIndex = 6
        '
        'CheckEditShowGrandTotalCount
        '
        Me.CheckEditShowGrandTotalCount.Location = New System.Drawing.Point(6, 477)
        Me.CheckEditShowGrandTotalCount.Name = "CheckEditShowGrandTotalCount"
        Me.CheckEditShowGrandTotalCount.Properties.Caption = "Show Count in Grand Total"
        Me.CheckEditShowGrandTotalCount.Size = New System.Drawing.Size(220, 19)
        Me.CheckEditShowGrandTotalCount.TabIndex = 4
        '
        'CheckEditShowGrandTotalTitle
        '
        Me.CheckEditShowGrandTotalTitle.Location = New System.Drawing.Point(6, 502)
        Me.CheckEditShowGrandTotalTitle.Name = "CheckEditShowGrandTotalTitle"
        Me.CheckEditShowGrandTotalTitle.Properties.Caption = "Show Title in Grand Total Row"
        Me.CheckEditShowGrandTotalTitle.Size = New System.Drawing.Size(220, 19)
        Me.CheckEditShowGrandTotalTitle.TabIndex = 5
        '
        'GridControl_SortGroup
        '
        Me.GridControl_SortGroup.Location = New System.Drawing.Point(6, 6)
        Me.GridControl_SortGroup.MainView = Me.GridView_Filters
        Me.GridControl_SortGroup.Name = "GridControl_SortGroup"
        Me.GridControl_SortGroup.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riLookUpEditSortAttribute, Me.riLookUpEditSortOrder, Me.RepositoryItemCheckEdit4, Me.RepositoryItemCheckEdit5, Me.RepositoryItemCheckEdit6})
        Me.GridControl_SortGroup.Size = New System.Drawing.Size(879, 441)
        Me.GridControl_SortGroup.TabIndex = 0
        Me.GridControl_SortGroup.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView_Filters})
        '
        'GridColumnSortAttribute
        '
        Me.GridColumnSortAttribute.ColumnEdit = Me.riLookUpEditSortAttribute
        Me.GridColumnSortAttribute.Name = "GridColumnSortAttribute"
        Me.GridColumnSortAttribute.Visible = True
        Me.GridColumnSortAttribute.VisibleIndex = 1
        Me.GridColumnSortAttribute.Width = 198
        '
        'GridColumnSortOrder
        '
        Me.GridColumnSortOrder.ColumnEdit = Me.riLookUpEditSortOrder
        Me.GridColumnSortOrder.Name = "GridColumnSortOrder"
        Me.GridColumnSortOrder.Visible = True
        Me.GridColumnSortOrder.VisibleIndex = 2
        Me.GridColumnSortOrder.Width = 185
        '
        'RepositoryItemCheckEdit6
        '
        Me.RepositoryItemCheckEdit6.AutoHeight = False
        Me.RepositoryItemCheckEdit6.Caption = "Check"
        Me.RepositoryItemCheckEdit6.Name = "RepositoryItemCheckEdit6"
        '
        'GridColumnShowHeader
        '
        Me.GridColumnShowHeader.ColumnEdit = Me.RepositoryItemCheckEdit6
        Me.GridColumnShowHeader.Name = "GridColumnShowHeader"
        Me.GridColumnShowHeader.Visible = True
        Me.GridColumnShowHeader.VisibleIndex = 3
        Me.GridColumnShowHeader.Width = 98
        '
        'GridColumnShowFooterCount
        '
        Me.GridColumnShowFooterCount.ColumnEdit = Me.RepositoryItemCheckEdit6
        Me.GridColumnShowFooterCount.Name = "GridColumnShowFooterCount"
        Me.GridColumnShowFooterCount.Visible = True
        Me.GridColumnShowFooterCount.VisibleIndex = 4
        Me.GridColumnShowFooterCount.Width = 98
        '
        'GridColumnShowFooterTitle
        '
        Me.GridColumnShowFooterTitle.ColumnEdit = Me.RepositoryItemCheckEdit6
        Me.GridColumnShowFooterTitle.Name = "GridColumnShowFooterTitle"
        Me.GridColumnShowFooterTitle.Visible = True
        Me.GridColumnShowFooterTitle.VisibleIndex = 5
        Me.GridColumnShowFooterTitle.Width = 98
        '
        'GridColumnShowBlankLine
        '
        Me.GridColumnShowBlankLine.ColumnEdit = Me.RepositoryItemCheckEdit6
        Me.GridColumnShowBlankLine.Name = "GridColumnShowBlankLine"
        Me.GridColumnShowBlankLine.Visible = True
        Me.GridColumnShowBlankLine.VisibleIndex = 6
        Me.GridColumnShowBlankLine.Width = 98
        '
        'XtraTabPageFormat
        '
        Me.XtraTabPageFormat.Appearance.HeaderActive.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XtraTabPageFormat.Appearance.HeaderActive.Options.UseFont = True
        Me.XtraTabPageFormat.Name = "XtraTabPageFormat"
        Me.XtraTabPageFormat.Size = New System.Drawing.Size(1168, 570)
        Me.XtraTabPageFormat.Text = "Format"
        '
        'GridColumnFormatBoundAttribute
        '
        Me.GridColumnFormatBoundAttribute.Name = "GridColumnFormatBoundAttribute"
        Me.GridColumnFormatBoundAttribute.Visible = True
        Me.GridColumnFormatBoundAttribute.VisibleIndex = 0
        Me.GridColumnFormatBoundAttribute.Width = 200
        '
        'GridColumnFormatIncludedBySheet
        '
        Me.GridColumnFormatIncludedBySheet.Name = "GridColumnFormatIncludedBySheet"
        Me.GridColumnFormatIncludedBySheet.Visible = True
        Me.GridColumnFormatIncludedBySheet.VisibleIndex = 7
        Me.GridColumnFormatIncludedBySheet.Width = 60
        '
        'GridColumnFormatHeaderText
        '
        Me.GridColumnFormatHeaderText.Name = "GridColumnFormatHeaderText"
        Me.GridColumnFormatHeaderText.Visible = True
        Me.GridColumnFormatHeaderText.VisibleIndex = 1
        Me.GridColumnFormatHeaderText.Width = 80
        '
        'riLookUpEditFormatCalculationType
        '
        Me.riLookUpEditFormatCalculationType.AutoHeight = False
        Me.riLookUpEditFormatCalculationType.Name = "riLookUpEditFormatCalculationType"
        '
        'XtraTabPageAppearance
        '
        Me.XtraTabPageAppearance.Appearance.HeaderActive.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XtraTabPageAppearance.Appearance.HeaderActive.Options.UseFont = True
        Me.XtraTabPageAppearance.Controls.Add(Me.ceRemoveBorder)
        Me.XtraTabPageAppearance.Controls.Add(Me.LabelControl_Appearance_FooterStyle)
        Me.XtraTabPageAppearance.Controls.Add(Me.LabelControl_Appearance_HeaderStyle)
        Me.XtraTabPageAppearance.Controls.Add(Me.GridLookUpEdit_Appearence_FooterStyle)
        Me.XtraTabPageAppearance.Controls.Add(Me.GridLookUpEdit_Appearence_OddRowStyle)
        Me.XtraTabPageAppearance.Controls.Add(Me.LabelControl_Appearance_GroupFooterStyle)
        Me.XtraTabPageAppearance.Controls.Add(Me.GridLookUpEdit_Appearence_EvenRowStyle)
        Me.XtraTabPageAppearance.Controls.Add(Me.LabelControl_Appearance_EvenRowStyle)
        Me.XtraTabPageAppearance.Controls.Add(Me.GridLookUpEdit_Appearence_GroupFooterStyle)
        Me.XtraTabPageAppearance.Controls.Add(Me.LabelControl_Appearance_OddRowStyle)
        Me.XtraTabPageAppearance.Controls.Add(Me.GridLookUpEdit_Appearence_GroupHeaderStyle)
        Me.XtraTabPageAppearance.Controls.Add(Me.ceUseStyles)
        Me.XtraTabPageAppearance.Controls.Add(Me.CheckEdit_AppearanceShowGridlines)
        Me.XtraTabPageAppearance.Name = "XtraTabPageAppearance"
        Me.XtraTabPageAppearance.Size = New System.Drawing.Size(1168, 570)
        Me.XtraTabPageAppearance.Text = "Appearance"
        '
        'ceRemoveBorder
        '
        Me.ceRemoveBorder.Location = New System.Drawing.Point(634, 109)
        Me.ceRemoveBorder.Name = "ceRemoveBorder"
        Me.ceRemoveBorder.Properties.Caption = "Remove Border"
        Me.ceRemoveBorder.Size = New System.Drawing.Size(130, 19)
        Me.ceRemoveBorder.TabIndex = 11
        '
        'LabelControl_Appearance_FooterStyle
        '
        Me.LabelControl_Appearance_FooterStyle.Location = New System.Drawing.Point(387, 56)
        Me.LabelControl_Appearance_FooterStyle.Name = "LabelControl_Appearance_FooterStyle"
        Me.LabelControl_Appearance_FooterStyle.Size = New System.Drawing.Size(60, 12)
        Me.LabelControl_Appearance_FooterStyle.TabIndex = 4
        Me.LabelControl_Appearance_FooterStyle.Text = "Footer Style"
        '
        'LabelControl_Appearance_HeaderStyle
        '
        Me.LabelControl_Appearance_HeaderStyle.Location = New System.Drawing.Point(387, 30)
        Me.LabelControl_Appearance_HeaderStyle.Name = "LabelControl_Appearance_HeaderStyle"
        Me.LabelControl_Appearance_HeaderStyle.Size = New System.Drawing.Size(64, 12)
        Me.LabelControl_Appearance_HeaderStyle.TabIndex = 1
        Me.LabelControl_Appearance_HeaderStyle.Text = "Header Style"
        '
        'GridLookUpEdit_Appearence_FooterStyle
        '
        Me.GridLookUpEdit_Appearence_FooterStyle.Location = New System.Drawing.Point(489, 53)
        Me.GridLookUpEdit_Appearence_FooterStyle.Name = "GridLookUpEdit_Appearence_FooterStyle"
        Me.GridLookUpEdit_Appearence_FooterStyle.Properties.AutoHeight = False
        Me.GridLookUpEdit_Appearence_FooterStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.GridLookUpEdit_Appearence_FooterStyle.Properties.View = Me.GridLookUpEdit_GridView_Appearance_FooterStyle
        Me.GridLookUpEdit_Appearence_FooterStyle.Size = New System.Drawing.Size(203, 18)
        Me.GridLookUpEdit_Appearence_FooterStyle.TabIndex = 5
        '
        'GridLookUpEdit_GridView_Appearance_FooterStyle
        '
        Me.GridLookUpEdit_GridView_Appearance_FooterStyle.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn3})
        Me.GridLookUpEdit_GridView_Appearance_FooterStyle.Name = "GridLookUpEdit_GridView_Appearance_FooterStyle"
        Me.GridLookUpEdit_GridView_Appearance_FooterStyle.OptionsView.ShowColumnHeaders = False
        Me.GridLookUpEdit_GridView_Appearance_FooterStyle.OptionsView.ShowGroupPanel = False
        '
        'GridColumn3
        '
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 0
        '
        'GridLookUpEdit_Appearence_OddRowStyle
        '
        Me.GridLookUpEdit_Appearence_OddRowStyle.Location = New System.Drawing.Point(489, 190)
        Me.GridLookUpEdit_Appearence_OddRowStyle.Name = "GridLookUpEdit_Appearence_OddRowStyle"
        Me.GridLookUpEdit_Appearence_OddRowStyle.Properties.AutoHeight = False
        Me.GridLookUpEdit_Appearence_OddRowStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.GridLookUpEdit_Appearence_OddRowStyle.Properties.View = Me.GridLookUpEdit_GridView_Appearance_OddRowStyle
        Me.GridLookUpEdit_Appearence_OddRowStyle.Size = New System.Drawing.Size(203, 18)
        Me.GridLookUpEdit_Appearence_OddRowStyle.TabIndex = 15
        '
        'GridLookUpEdit_GridView_Appearance_OddRowStyle
        '
        Me.GridLookUpEdit_GridView_Appearance_OddRowStyle.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn8})
        Me.GridLookUpEdit_GridView_Appearance_OddRowStyle.Name = "GridLookUpEdit_GridView_Appearance_OddRowStyle"
        Me.GridLookUpEdit_GridView_Appearance_OddRowStyle.OptionsView.ShowColumnHeaders = False
        Me.GridLookUpEdit_GridView_Appearance_OddRowStyle.OptionsView.ShowGroupPanel = False
        '
        'GridColumn8
        '
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 0
        '
        'LabelControl_Appearance_GroupFooterStyle
        '
        Me.LabelControl_Appearance_GroupFooterStyle.Location = New System.Drawing.Point(387, 135)
        Me.LabelControl_Appearance_GroupFooterStyle.Name = "LabelControl_Appearance_GroupFooterStyle"
        Me.LabelControl_Appearance_GroupFooterStyle.Size = New System.Drawing.Size(95, 12)
        Me.LabelControl_Appearance_GroupFooterStyle.TabIndex = 11
        Me.LabelControl_Appearance_GroupFooterStyle.Text = "Group Footer Style"
        '
        'GridLookUpEdit_Appearence_EvenRowStyle
        '
        Me.GridLookUpEdit_Appearence_EvenRowStyle.Location = New System.Drawing.Point(489, 163)
        Me.GridLookUpEdit_Appearence_EvenRowStyle.Name = "GridLookUpEdit_Appearence_EvenRowStyle"
        Me.GridLookUpEdit_Appearence_EvenRowStyle.Properties.AutoHeight = False
        Me.GridLookUpEdit_Appearence_EvenRowStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.GridLookUpEdit_Appearence_EvenRowStyle.Properties.View = Me.GridLookUpEdit_GridView_Appearance_EvenRowStyle
        Me.GridLookUpEdit_Appearence_EvenRowStyle.Size = New System.Drawing.Size(203, 18)
        Me.GridLookUpEdit_Appearence_EvenRowStyle.TabIndex = 13
        '
        'GridLookUpEdit_GridView_Appearance_EvenRowStyle
        '
        Me.GridLookUpEdit_GridView_Appearance_EvenRowStyle.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn7})
        Me.GridLookUpEdit_GridView_Appearance_EvenRowStyle.Name = "GridLookUpEdit_GridView_Appearance_EvenRowStyle"
        Me.GridLookUpEdit_GridView_Appearance_EvenRowStyle.OptionsView.ShowColumnHeaders = False
        Me.GridLookUpEdit_GridView_Appearance_EvenRowStyle.OptionsView.ShowGroupPanel = False
        '
        'GridColumn7
        '
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 0
        '
        'GridLookUpEdit_GridView_Appearance_GroupBlankStyle
        '
        Me.GridLookUpEdit_GridView_Appearance_GroupBlankStyle.Name = "GridLookUpEdit_GridView_Appearance_GroupBlankStyle"
        Me.GridLookUpEdit_GridView_Appearance_GroupBlankStyle.OptionsView.ShowGroupPanel = False
        '
        'LabelControl_Appearance_EvenRowStyle
        '
        Me.LabelControl_Appearance_EvenRowStyle.Location = New System.Drawing.Point(387, 166)
        Me.LabelControl_Appearance_EvenRowStyle.Name = "LabelControl_Appearance_EvenRowStyle"
        Me.LabelControl_Appearance_EvenRowStyle.Size = New System.Drawing.Size(73, 12)
        Me.LabelControl_Appearance_EvenRowStyle.TabIndex = 12
        Me.LabelControl_Appearance_EvenRowStyle.Text = "Even Row Style"
        '
        'GridLookUpEdit_Appearence_GroupFooterStyle
        '
        Me.GridLookUpEdit_Appearence_GroupFooterStyle.Location = New System.Drawing.Point(489, 132)
        Me.GridLookUpEdit_Appearence_GroupFooterStyle.Name = "GridLookUpEdit_Appearence_GroupFooterStyle"
        Me.GridLookUpEdit_Appearence_GroupFooterStyle.Properties.AutoHeight = False
        Me.GridLookUpEdit_Appearence_GroupFooterStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.GridLookUpEdit_Appearence_GroupFooterStyle.Properties.View = Me.GridLookUpEdit_GridView_Appearance_GroupBlankStyle
        Me.GridLookUpEdit_Appearence_GroupFooterStyle.Size = New System.Drawing.Size(203, 18)
        Me.GridLookUpEdit_Appearence_GroupFooterStyle.TabIndex = 10
        '
        'GridColumn5
        '
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 0
        '
        'LabelControl_Appearance_OddRowStyle
        '
        Me.LabelControl_Appearance_OddRowStyle.Location = New System.Drawing.Point(387, 193)
        Me.LabelControl_Appearance_OddRowStyle.Name = "LabelControl_Appearance_OddRowStyle"
        Me.LabelControl_Appearance_OddRowStyle.Size = New System.Drawing.Size(69, 12)
        Me.LabelControl_Appearance_OddRowStyle.TabIndex = 14
        Me.LabelControl_Appearance_OddRowStyle.Text = "Odd Row Style"
        '
        'GridLookUpEdit_Appearence_GroupHeaderStyle
        '
        Me.GridLookUpEdit_Appearence_GroupHeaderStyle.Location = New System.Drawing.Point(489, 104)
        Me.GridLookUpEdit_Appearence_GroupHeaderStyle.Name = "GridLookUpEdit_Appearence_GroupHeaderStyle"
        Me.GridLookUpEdit_Appearence_GroupHeaderStyle.Properties.AutoHeight = False
        Me.GridLookUpEdit_Appearence_GroupHeaderStyle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.GridLookUpEdit_Appearence_GroupHeaderStyle.Properties.View = Me.GridLookUpEdit_GridView_Appearance_GroupHeaderStyle
        Me.GridLookUpEdit_Appearence_GroupHeaderStyle.Size = New System.Drawing.Size(203, 18)
        Me.GridLookUpEdit_Appearence_GroupHeaderStyle.TabIndex = 7
        '
        'GridLookUpEdit_GridView_Appearance_GroupHeaderStyle
        '
        Me.GridLookUpEdit_GridView_Appearance_GroupHeaderStyle.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn4})
        Me.GridLookUpEdit_GridView_Appearance_GroupHeaderStyle.Name = "GridLookUpEdit_GridView_Appearance_GroupHeaderStyle"
        Me.GridLookUpEdit_GridView_Appearance_GroupHeaderStyle.OptionsView.ShowColumnHeaders = False
        Me.GridLookUpEdit_GridView_Appearance_GroupHeaderStyle.OptionsView.ShowGroupPanel = False
        '
        'GridColumn4
        '
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 0
        '
        'ceUseStyles
        '
        Me.ceUseStyles.Location = New System.Drawing.Point(374, 83)
        Me.ceUseStyles.Name = "ceUseStyles"
        Me.ceUseStyles.Properties.Caption = "Use Styles"
        Me.ceUseStyles.Size = New System.Drawing.Size(130, 19)
        Me.ceUseStyles.TabIndex = 3
        '
        'CheckEdit_AppearanceShowGridlines
        '
        Me.CheckEdit_AppearanceShowGridlines.Location = New System.Drawing.Point(374, 27)
        Me.CheckEdit_AppearanceShowGridlines.Name = "CheckEdit_AppearanceShowGridlines"
        Me.CheckEdit_AppearanceShowGridlines.Properties.Caption = "Show Gridlines"
        Me.CheckEdit_AppearanceShowGridlines.Size = New System.Drawing.Size(130, 19)
        Me.CheckEdit_AppearanceShowGridlines.TabIndex = 0
        '
        'LabelControlHint
        '
        Me.LabelControlHint.Appearance.ForeColor = System.Drawing.Color.Red
        Me.LabelControlHint.Location = New System.Drawing.Point(5, 30)
        Me.LabelControlHint.Name = "LabelControlHint"
        Me.LabelControlHint.Size = New System.Drawing.Size(0, 13)
        Me.LabelControlHint.TabIndex = 10
        '
        'GroupControl_Diagram
        '
        Me.GroupControl_Diagram.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl_Diagram.AppearanceCaption.Options.UseTextOptions = True
        Me.GroupControl_Diagram.AppearanceCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.GroupControl_Diagram.Controls.Add(Me.LabelControl_DiagramType)
        Me.GroupControl_Diagram.Controls.Add(Me.LabelControl_DiagramDescription)
        Me.GroupControl_Diagram.Controls.Add(Me.LabelControl_DiagramDatasource)
        Me.GroupControl_Diagram.Location = New System.Drawing.Point(1179, 1)
        Me.GroupControl_Diagram.Name = "GroupControl_Diagram"
        Me.GroupControl_Diagram.Size = New System.Drawing.Size(0, 488)
        Me.GroupControl_Diagram.TabIndex = 12
        Me.GroupControl_Diagram.Text = "Table Diagram"
        '
        'LabelControl_DiagramDescription
        '
        Me.LabelControl_DiagramDescription.Location = New System.Drawing.Point(0, 84)
        Me.LabelControl_DiagramDescription.Name = "LabelControl_DiagramDescription"
        Me.LabelControl_DiagramDescription.Size = New System.Drawing.Size(0, 13)
        Me.LabelControl_DiagramDescription.TabIndex = 3
        '
        'GridColumn10
        '
        Me.GridColumn10.Name = "GridColumn10"
        Me.GridColumn10.Visible = True
        Me.GridColumn10.VisibleIndex = 0
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn10})
        Me.GridView1.Name = "GridView1"
        '
        'LabelControl_DiagramDatasource
        '
        Me.LabelControl_DiagramDatasource.Location = New System.Drawing.Point(0, 107)
        Me.LabelControl_DiagramDatasource.Name = "LabelControl_DiagramDatasource"
        Me.LabelControl_DiagramDatasource.Size = New System.Drawing.Size(0, 13)
        Me.LabelControl_DiagramDatasource.TabIndex = 4
        '
        'LabelControl_DiagramType
        '
        Me.LabelControl_DiagramType.Location = New System.Drawing.Point(0, 62)
        Me.LabelControl_DiagramType.Name = "LabelControl_DiagramType"
        Me.LabelControl_DiagramType.Size = New System.Drawing.Size(0, 13)
        Me.LabelControl_DiagramType.TabIndex = 5
        '
        'TableEditDialog
        '
        Me.AllowDrop = True
        Me.ClientSize = New System.Drawing.Size(1179, 560)
        Me.Controls.Add(Me.LabelControlHint)
        Me.Controls.Add(Me.ComboBox_PhaseFilter)
        Me.Controls.Add(Me.ComboBox_Phase)
        Me.Controls.Add(Me.LabelControl_TableName)
        Me.Controls.Add(Me.ButtonEdit_TableName)
        Me.Controls.Add(Me.LabelControl_Datasource)
        Me.Controls.Add(Me.LookUpEdit_Datasource)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.GroupControl_Diagram)
        Me.Controls.Add(Me.sbCancel)
        Me.Controls.Add(Me.sbOK)
        Me.Controls.Add(Me.xtcMain)
        Me.MaximumSize = New System.Drawing.Size(0, 0)
        Me.MinimumSize = New System.Drawing.Size(1188, 483)
        Me.Name = "TableEditDialog"
        Me.Text = "Edit table"
        CType(Me.riLookUpEditSortAttribute, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riLookUpEditSortOrder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewAvailableFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControlSelectedFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpEdit_Datasource.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEdit_TableName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox_Phase.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox_PhaseFilter.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabPageFields.ResumeLayout(False)
        CType(Me.GridView_Filters, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemGridLookUpEdit_Filter_Attribute, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riLookUpEdit_FilterType_Numbers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabPageSortGroup.ResumeLayout(False)
        CType(Me.CheckEditItemize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEditCustomGrandTotalTitle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEditShowGrandTotalCount.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEditShowGrandTotalTitle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl_SortGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabPageFormat.ResumeLayout(False)
        CType(Me.riLookUpEditFormatCalculationType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabPageAppearance.ResumeLayout(False)
        Me.XtraTabPageAppearance.PerformLayout()
        CType(Me.ceRemoveBorder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLookUpEdit_Appearence_FooterStyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLookUpEdit_GridView_Appearance_FooterStyle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLookUpEdit_Appearence_OddRowStyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLookUpEdit_GridView_Appearance_OddRowStyle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLookUpEdit_Appearence_EvenRowStyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLookUpEdit_GridView_Appearance_EvenRowStyle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLookUpEdit_GridView_Appearance_GroupBlankStyle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLookUpEdit_Appearence_GroupFooterStyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLookUpEdit_Appearence_GroupHeaderStyle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLookUpEdit_GridView_Appearance_GroupHeaderStyle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceUseStyles.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit_AppearanceShowGridlines.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl_Diagram, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
