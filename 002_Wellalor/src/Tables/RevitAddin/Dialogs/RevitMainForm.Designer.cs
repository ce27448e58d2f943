namespace Wellalor.Tables.RevitAddin.Dialogs
{
    public partial class RevitMainForm : Wellalor.Tables.Dialogs.BaseMainForm
    {
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(RevitMainForm));
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip2 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem3 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem2 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem2 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem4 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip3 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem5 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem3 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem3 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem6 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip4 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem7 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem4 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip5 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem9 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem5 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem5 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem10 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip6 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem11 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem6 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem6 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem12 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip7 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem13 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem7 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem7 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem14 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip8 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem15 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem8 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem8 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem16 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip9 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem17 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem9 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem9 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem18 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip10 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem19 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem10 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem10 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem20 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip11 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem21 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem11 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem11 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem22 = new DevExpress.Utils.ToolTipTitleItem();
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.appMenu)).BeginInit();
            this.SuspendLayout();
            // ribbonControl
            this.ribbonControl.ExpandCollapseItem.Id = 0;
            this.ribbonControl.MaxItemId = 1550;
            this.ribbonControl.SearchEditItem.AccessibleName = "Search Item";
            this.ribbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.ribbonControl.SearchEditItem.EditWidth = 150;
            this.ribbonControl.SearchEditItem.Id = -5000;
            this.ribbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.ribbonControl.SearchEditItem.UseEditorPadding = false;
            this.ribbonControl.Size = new System.Drawing.Size(1698, 158);
            // bbiSingleField
            this.bbiSingleField.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiSingleField.ImageOptions.Image")));
            this.bbiSingleField.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiSingleField.ImageOptions.LargeImage")));
            toolTipTitleItem1.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image")));
            toolTipTitleItem1.Text = "Project/Element Info";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Provides options to write Project Information to the selected cell in Tables.\r\nTi" +
    "p: You can use the context menu as well (right click in cell)";
            toolTipTitleItem2.AllowHtmlText = DevExpress.Utils.DefaultBoolean.True;
            toolTipTitleItem2.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image1")));
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "<href=https://help.example/hc/en-us/articles/360010486117>Click here to g" +
    "et more help</href>";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.bbiSingleField.SuperTip = superToolTip1;
            // appMenu
            this.appMenu.MenuAppearance.SideStrip.Options.UseBackColor = true;
            this.appMenu.MenuAppearance.SideStripNonRecent.Options.UseBackColor = true;
            // bsiSpeicalLists
            toolTipTitleItem3.Text = "Special Lists";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Provides options for creating new special schedules like Family schedules, Revisi" +
    "on schedules etc.";
            toolTipTitleItem4.AllowHtmlText = DevExpress.Utils.DefaultBoolean.True;
            toolTipTitleItem4.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image2")));
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "<href=https://help.example/hc/en-us/articles/360010486057>Click here to g" +
    "et more help</href>";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipSeparatorItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            this.bsiSpeicalLists.SuperTip = superToolTip2;
            // bbiTypeReports
            this.bbiTypeReports.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiTypeReports.ImageOptions.Image")));
            this.bbiTypeReports.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiTypeReports.ImageOptions.LargeImage")));
            toolTipTitleItem5.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image3")));
            toolTipTitleItem5.Text = "Type Reports";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Create new Type Reports based on a selected Category.";
            toolTipTitleItem6.AllowHtmlText = DevExpress.Utils.DefaultBoolean.True;
            toolTipTitleItem6.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image4")));
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "<href=https://help.example/hc/en-us/articles/360010486617>Click here to g" +
    "et more help</href>";
            superToolTip3.Items.Add(toolTipTitleItem5);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipSeparatorItem3);
            superToolTip3.Items.Add(toolTipTitleItem6);
            this.bbiTypeReports.SuperTip = superToolTip3;
            // bbiModelBasedReport
            this.bbiModelBasedReport.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiModelBasedReport.ImageOptions.Image")));
            this.bbiModelBasedReport.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiModelBasedReport.ImageOptions.LargeImage")));
            toolTipTitleItem7.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image5")));
            toolTipTitleItem7.Text = "Model Elements";
            toolTipItem4.LeftIndent = 6;
            toolTipItem4.Text = "Shows all Model based Elements and Rooms grouped by Category";
            toolTipTitleItem8.AllowHtmlText = DevExpress.Utils.DefaultBoolean.True;
            toolTipTitleItem8.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image6")));
            toolTipTitleItem8.LeftIndent = 6;
            toolTipTitleItem8.Text = "<href=https://help.example/hc/en-us/articles/360010486637>Click here to g" +
    "et more help</href>";
            superToolTip4.Items.Add(toolTipTitleItem7);
            superToolTip4.Items.Add(toolTipItem4);
            superToolTip4.Items.Add(toolTipSeparatorItem4);
            superToolTip4.Items.Add(toolTipTitleItem8);
            this.bbiModelBasedReport.SuperTip = superToolTip4;
            // bbiTestTableFunc
            this.bbiTestTableFunc.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiTestTableFunc.ImageOptions.Image")));
            this.bbiTestTableFunc.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiTestTableFunc.ImageOptions.LargeImage")));
            // bbiCopyToProject
            this.bbiCopyToProject.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiCopyToProject.ImageOptions.Image")));
            this.bbiCopyToProject.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiCopyToProject.ImageOptions.LargeImage")));
            // bbiDeleteElements
            this.bbiDeleteElements.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiDeleteElements.ImageOptions.Image")));
            this.bbiDeleteElements.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiDeleteElements.ImageOptions.LargeImage")));
            toolTipTitleItem9.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image7")));
            toolTipTitleItem9.Text = "Delete Elements";
            toolTipItem5.LeftIndent = 6;
            toolTipItem5.Text = "Please note that you are not just removing rows from your table, but also deleti" +
    "ng the associated elements and their dependants and geometry from your Revit pr" +
    "oject.";
            toolTipTitleItem10.AllowHtmlText = DevExpress.Utils.DefaultBoolean.True;
            toolTipTitleItem10.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image8")));
            toolTipTitleItem10.LeftIndent = 6;
            toolTipTitleItem10.Text = "<href=https://help.example/hc/en-us/articles/360010486537>Click here to g" +
    "et more help</href>";
            superToolTip5.Items.Add(toolTipTitleItem9);
            superToolTip5.Items.Add(toolTipItem5);
            superToolTip5.Items.Add(toolTipSeparatorItem5);
            superToolTip5.Items.Add(toolTipTitleItem10);
            this.bbiDeleteElements.SuperTip = superToolTip5;
            // bbiRenameElements
            this.bbiRenameElements.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiRenameElements.ImageOptions.Image")));
            this.bbiRenameElements.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiRenameElements.ImageOptions.LargeImage")));
            toolTipTitleItem11.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image9")));
            toolTipTitleItem11.Text = "Rename Elements";
            toolTipItem6.LeftIndent = 6;
            toolTipItem6.Text = "Rename the selected Elements. New names will apply immediately.";
            toolTipTitleItem12.AllowHtmlText = DevExpress.Utils.DefaultBoolean.True;
            toolTipTitleItem12.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image10")));
            toolTipTitleItem12.LeftIndent = 6;
            toolTipTitleItem12.Text = "<href=https://help.example/hc/en-us/articles/360010596038>Click here to g" +
    "et more help</href>";
            superToolTip6.Items.Add(toolTipTitleItem11);
            superToolTip6.Items.Add(toolTipItem6);
            superToolTip6.Items.Add(toolTipSeparatorItem6);
            superToolTip6.Items.Add(toolTipTitleItem12);
            this.bbiRenameElements.SuperTip = superToolTip6;
            // bbiImportSchedules
            this.bbiImportSchedules.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiImportSchedules.ImageOptions.Image")));
            this.bbiImportSchedules.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiImportSchedules.ImageOptions.LargeImage")));
            toolTipTitleItem13.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image11")));
            toolTipTitleItem13.Text = "Import Schedule";
            toolTipItem7.LeftIndent = 6;
            toolTipItem7.Text = "Imports given Revit schedules to Tables.";
            toolTipTitleItem14.AllowHtmlText = DevExpress.Utils.DefaultBoolean.True;
            toolTipTitleItem14.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image12")));
            toolTipTitleItem14.LeftIndent = 6;
            toolTipTitleItem14.Text = "<href=https://help.example/hc/en-us/articles/360010486097>Click here to g" +
    "et more help</href>";
            superToolTip7.Items.Add(toolTipTitleItem13);
            superToolTip7.Items.Add(toolTipItem7);
            superToolTip7.Items.Add(toolTipSeparatorItem7);
            superToolTip7.Items.Add(toolTipTitleItem14);
            this.bbiImportSchedules.SuperTip = superToolTip7;
            // bbiRevitColorDialog
            this.bbiRevitColorDialog.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiRevitColorDialog.ImageOptions.Image")));
            this.bbiRevitColorDialog.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiRevitColorDialog.ImageOptions.LargeImage")));
            // bbiElementsOnWorksetsReport
            this.bbiElementsOnWorksetsReport.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiElementsOnWorksetsReport.ImageOptions.Image")));
            this.bbiElementsOnWorksetsReport.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiElementsOnWorksetsReport.ImageOptions.LargeImage")));
            // bbiSelectInRevit
            this.bbiSelectInRevit.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiSelectInRevit.ImageOptions.Image")));
            this.bbiSelectInRevit.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiSelectInRevit.ImageOptions.LargeImage")));
            toolTipTitleItem15.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image13")));
            toolTipTitleItem15.Text = "Highlight in Revit";
            toolTipItem8.LeftIndent = 6;
            toolTipItem8.Text = "The selected Elements in your Table will be selected in your Revit model.";
            toolTipTitleItem16.AllowHtmlText = DevExpress.Utils.DefaultBoolean.True;
            toolTipTitleItem16.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image14")));
            toolTipTitleItem16.LeftIndent = 6;
            toolTipTitleItem16.Text = "<href=https://help.example/hc/en-us/articles/360010486557>Click here to g" +
    "et more help</href>";
            superToolTip8.Items.Add(toolTipTitleItem15);
            superToolTip8.Items.Add(toolTipItem8);
            superToolTip8.Items.Add(toolTipSeparatorItem8);
            superToolTip8.Items.Add(toolTipTitleItem16);
            this.bbiSelectInRevit.SuperTip = superToolTip8;
            // bbiResetGraphicsOverrides
            this.bbiResetGraphicsOverrides.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiResetGraphicsOverrides.ImageOptions.Image")));
            this.bbiResetGraphicsOverrides.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiResetGraphicsOverrides.ImageOptions.LargeImage")));
            // bbiPreview
            this.bbiPreview.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiPreview.ImageOptions.Image")));
            this.bbiPreview.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiPreview.ImageOptions.LargeImage")));
            toolTipTitleItem17.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image15")));
            toolTipTitleItem17.Text = "Preview";
            toolTipItem9.LeftIndent = 6;
            toolTipTitleItem18.AllowHtmlText = DevExpress.Utils.DefaultBoolean.True;
            toolTipTitleItem18.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image16")));
            toolTipTitleItem18.LeftIndent = 6;
            toolTipTitleItem18.Text = "<href=https://help.example/hc/en-us/articles/360010486577>Click here to g" +
    "et more help</href>";
            superToolTip9.Items.Add(toolTipTitleItem17);
            superToolTip9.Items.Add(toolTipItem9);
            superToolTip9.Items.Add(toolTipSeparatorItem9);
            superToolTip9.Items.Add(toolTipTitleItem18);
            this.bbiPreview.SuperTip = superToolTip9;
            // bbiNewSchedules
            this.bbiNewSchedules.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiNewSchedules.ImageOptions.Image")));
            this.bbiNewSchedules.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiNewSchedules.ImageOptions.LargeImage")));
            toolTipTitleItem19.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image17")));
            toolTipTitleItem19.Text = "New Schedule";
            toolTipItem10.LeftIndent = 6;
            toolTipItem10.Text = "Provides options for creating schedules, including type lists, material takeoffs" +
    ", plan lists and view lists";
            toolTipTitleItem20.AllowHtmlText = DevExpress.Utils.DefaultBoolean.True;
            toolTipTitleItem20.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image18")));
            toolTipTitleItem20.LeftIndent = 6;
            toolTipTitleItem20.Text = "<href=https://help.example/hc/en-us/articles/360010485817>Click here to g" +
    "et more help</href>";
            superToolTip10.Items.Add(toolTipTitleItem19);
            superToolTip10.Items.Add(toolTipItem10);
            superToolTip10.Items.Add(toolTipSeparatorItem10);
            superToolTip10.Items.Add(toolTipTitleItem20);
            this.bbiNewSchedules.SuperTip = superToolTip10;
            // bbiShowSelectedElements
            this.bbiShowSelectedElements.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiShowSelectedElements.ImageOptions.Image")));
            this.bbiShowSelectedElements.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiShowSelectedElements.ImageOptions.LargeImage")));
            // sscMain
            this.sscMain.Options.Behavior.SaveAs = DevExpress.XtraSpreadsheet.DocumentCapability.Enabled;
            this.sscMain.Options.Culture = new System.Globalization.CultureInfo("en-US");
            this.sscMain.Options.Save.CurrentFileName = "C:\\Users\\jdoe.WELLALOR\\AppData\\Roaming\\Wellalor\\Tables\\DefaultWorkspace.xlsx";
            this.sscMain.Options.Save.CurrentFormat = DevExpress.Spreadsheet.DocumentFormat.Xlsx;
            this.sscMain.Size = new System.Drawing.Size(1698, 855);
            // bbiImportSchedule
            this.bbiImportSchedule.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiImportSchedule.ImageOptions.Image")));
            this.bbiImportSchedule.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiImportSchedule.ImageOptions.LargeImage")));
            // bbiNewSchedule
            this.bbiNewSchedule.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiNewSchedule.ImageOptions.Image")));
            this.bbiNewSchedule.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiNewSchedule.ImageOptions.LargeImage")));
            // bbiCreateReportBook
            this.bbiCreateReportBook.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiCreateReportBook.ImageOptions.Image")));
            this.bbiCreateReportBook.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiCreateReportBook.ImageOptions.LargeImage")));
            // bbiAddGroupField
            this.bbiAddGroupField.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiAddGroupField.ImageOptions.Image")));
            this.bbiAddGroupField.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiAddGroupField.ImageOptions.LargeImage")));
            // bbiConnectIFCFiles
            this.bbiConnectIFCFiles.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiConnectIFCFiles.ImageOptions.Image")));
            this.bbiConnectIFCFiles.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiConnectIFCFiles.ImageOptions.LargeImage")));
            // bbiWriteIFC
            this.bbiWriteIFC.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiWriteIFC.ImageOptions.Image")));
            this.bbiWriteIFC.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiWriteIFC.ImageOptions.LargeImage")));
            // bbiNewSchedulesIFC
            this.bbiNewSchedulesIFC.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiNewSchedulesIFC.ImageOptions.Image")));
            this.bbiNewSchedulesIFC.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiNewSchedulesIFC.ImageOptions.LargeImage")));
            // bbiNewIFCParameter
            this.bbiNewIFCParameter.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiNewIFCParameter.ImageOptions.Image")));
            this.bbiNewIFCParameter.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiNewIFCParameter.ImageOptions.LargeImage")));
            // bbiShowIFCModel
            this.bbiShowIFCModel.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiShowIFCModel.ImageOptions.Image")));
            this.bbiShowIFCModel.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiShowIFCModel.ImageOptions.LargeImage")));
            // bbiRefreshElementFilter
            this.bbiRefreshElementFilter.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiRefreshElementFilter.ImageOptions.Image")));
            // bciShowIFCOnlyVisibleElements
            this.bciShowIFCOnlyVisibleElements.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bciShowIFCOnlyVisibleElements.ImageOptions.Image")));
            this.bciShowIFCOnlyVisibleElements.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bciShowIFCOnlyVisibleElements.ImageOptions.LargeImage")));
            // bbiNavisworksEditUserParameters
            this.bbiNavisworksEditUserParameters.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiNavisworksEditUserParameters.ImageOptions.Image")));
            this.bbiNavisworksEditUserParameters.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiNavisworksEditUserParameters.ImageOptions.LargeImage")));
            // bbiCreateAreas
            this.bbiCreateAreas.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            // bbiNewSchedulesNavisworks
            this.bbiNewSchedulesNavisworks.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiNewSchedulesNavisworks.ImageOptions.Image")));
            this.bbiNewSchedulesNavisworks.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiNewSchedulesNavisworks.ImageOptions.LargeImage")));
            // bbiNavisworksSelection
            this.bbiNavisworksSelection.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiNavisworksSelection.ImageOptions.Image")));
            this.bbiNavisworksSelection.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiNavisworksSelection.ImageOptions.LargeImage")));
            // bbiConvertIFCElement
            this.bbiConvertIFCElement.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiConvertIFCElement.ImageOptions.Image")));
            this.bbiConvertIFCElement.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiConvertIFCElement.ImageOptions.LargeImage")));
            // bsiSmartCreation
            this.bsiSmartCreation.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bsiSmartCreation.ImageOptions.Image")));
            this.bsiSmartCreation.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bsiSmartCreation.ImageOptions.LargeImage")));
            toolTipTitleItem21.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image19")));
            toolTipTitleItem21.Text = "Smart Creation";
            toolTipItem11.LeftIndent = 6;
            toolTipItem11.Text = "Provides commands for creating new levels, views, rooms and sheets.";
            toolTipTitleItem22.AllowHtmlText = DevExpress.Utils.DefaultBoolean.True;
            toolTipTitleItem22.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("resource.Image20")));
            toolTipTitleItem22.LeftIndent = 6;
            toolTipTitleItem22.Text = "<href=https://help.example/hc/en-us/articles/360010486077>Click here to g" +
    "et more help</href>";
            superToolTip11.Items.Add(toolTipTitleItem21);
            superToolTip11.Items.Add(toolTipItem11);
            superToolTip11.Items.Add(toolTipSeparatorItem11);
            superToolTip11.Items.Add(toolTipTitleItem22);
            this.bsiSmartCreation.SuperTip = superToolTip11;
            // bbiEditFamilyFiles
            this.bbiEditFamilyFiles.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiEditFamilyFiles.ImageOptions.Image")));
            this.bbiEditFamilyFiles.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiEditFamilyFiles.ImageOptions.LargeImage")));
            // bbiExportParameters
            this.bbiExportParameters.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiExportParameters.ImageOptions.Image")));
            this.bbiExportParameters.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiExportParameters.ImageOptions.LargeImage")));
            // bbiReplaceParameter
            this.bbiReplaceParameter.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiReplaceParameter.ImageOptions.Image")));
            this.bbiReplaceParameter.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiReplaceParameter.ImageOptions.LargeImage")));
            // bbiSharedParameterFile
            this.bbiSharedParameterFile.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiSharedParameterFile.ImageOptions.Image")));
            this.bbiSharedParameterFile.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiSharedParameterFile.ImageOptions.LargeImage")));
            // bbiAdvancedCommands
            this.bbiAdvancedCommands.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("bbiAdvancedCommands.ImageOptions.Image")));
            this.bbiAdvancedCommands.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("bbiAdvancedCommands.ImageOptions.LargeImage")));
            // RevitMainForm
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.ClientSize = new System.Drawing.Size(1698, 1069);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("RevitMainForm.IconOptions.Icon")));
            this.IconOptions.Image = global::Wellalor.Tables.RevitAddin.My.Resources.Resources.Icon_Tables_for_Revit_32;
            this.Name = "RevitMainForm";
            this.Text = "Tables by Wellalor - DefaultWorkspace";
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.appMenu)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

    }
}
