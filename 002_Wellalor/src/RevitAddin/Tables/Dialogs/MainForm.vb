Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices.Application
Imports Autodesk.Revit.DB.UnitFormatUtils

Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors

Imports Wellalor.RevitAddin.Tables.Data

Namespace Wellalor.RevitAddin.Tables.Dialogs
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Public Class MainForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' Friend WithEvents turns each declaration here into a property rather than a bare field.
        ''' Assigning a new object to it detaches any Handles-bound handlers from the old object and
        ''' attaches them to the new one, and assigning Nothing detaches them. Friend lets any code
        ''' in this assembly reach the item and change this form's ribbon directly. Until assigned,
        ''' each one is Nothing, so reading its Caption or Enabled before then throws a
        ''' NullReferenceException.
        ''' </summary>
        Friend WithEvents BarButtonGroup5 As DevExpress.XtraBars.BarButtonGroup
        ''' <summary>
        ''' A check item keeps a Checked state as well as acting as a button. When several check
        ''' items share one nonzero GroupIndex, they behave as a radio set: checking one clears the
        ''' others in that set, so two of them never show as checked together.
        ''' </summary>
        Friend WithEvents SpreadsheetCommandBarCheckItem33 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        ''' <summary>
        ''' A button group runs no command of its own. It only lays out the items linked into its
        ''' ItemLinks side by side inside a ribbon page group, and a click on a member goes to that
        ''' member. What a group shows depends entirely on those links.
        ''' </summary>
        Friend WithEvents BarButtonGroup6 As DevExpress.XtraBars.BarButtonGroup
        Friend WithEvents BarButtonGroup7 As DevExpress.XtraBars.BarButtonGroup
        Friend WithEvents BarButtonGroup8 As DevExpress.XtraBars.BarButtonGroup
        Friend WithEvents BarButtonGroup9 As DevExpress.XtraBars.BarButtonGroup
        ''' <summary>
        ''' Each spreadsheet command button is tied to one spreadsheet command, and that command
        ''' does the edit on the workbook. The numeric suffixes on these names run out of order and
        ''' with gaps. They set neither the ribbon order nor any link between items, because the
        ''' order on screen follows the order of links in each page group or group item.
        ''' </summary>
        Friend WithEvents SpreadsheetCommandBarButtonItem115 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem116 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem117 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem118 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem120 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents BarButtonGroup10 As DevExpress.XtraBars.BarButtonGroup
        Friend WithEvents SpreadsheetCommandBarButtonItem122 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        ''' <summary>
        ''' A sub item shows a drop-down arrow and lists only the items linked into its own
        ''' ItemLinks. Declaring an item next to it here does not put that item in its drop-down,
        ''' and an item linked nowhere is never shown at all.
        ''' </summary>
        Friend WithEvents SpreadsheetCommandBarSubItem1 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem1 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem2 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem3 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem2 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem4 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem5 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem6 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem7 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem3 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem8 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem9 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem10 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem11 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem12 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem4 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem13 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem14 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarCheckItem1 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarCheckItem2 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarCheckItem3 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarCheckItem4 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        ''' <summary>
        ''' A gallery item shows its choices as a grid of previews inside the ribbon. Picking one
        ''' applies that choice to the current selection through the spreadsheet command the item is
        ''' bound to. Its entries are filled by the item itself, not from links declared in this
        ''' form.
        ''' </summary>
        Friend WithEvents GalleryPivotStylesItem1 As DevExpress.XtraSpreadsheet.UI.GalleryPivotStylesItem
        Friend WithEvents SpreadsheetCommandBarButtonItem15 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem16 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem17 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem18 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem19 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem20 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem21 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        ''' <summary>
        ''' Sub items can be nested: a sub item linked into another one opens as a cascading
        ''' drop-down. Each level shows only its own links, so moving an item between levels means
        ''' moving its link, not its declaration.
        ''' </summary>
        Friend WithEvents SpreadsheetCommandBarSubItem5 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem22 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem23 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem24 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem6 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem25 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem26 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem7 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem27 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem28 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem29 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem30 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem8 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem31 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem32 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem33 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem34 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        ''' <summary>
        ''' The CheckedChanged event of a check item fires whether the state changes through a click
        ''' or through code. A handler attached to it therefore cannot assume that the user made the
        ''' change.
        ''' </summary>
        Friend WithEvents SpreadsheetCommandBarCheckItem5 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarCheckItem6 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarCheckItem7 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarSubItem9 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem35 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem36 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem10 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem37 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem38 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        ''' <summary>
        ''' A static item only shows a caption or an image. It has no command and no pressed state,
        ''' so a click does nothing beyond raising ItemClick, and that matters only if some handler
        ''' listens for it.
        ''' </summary>
        Friend WithEvents BarStaticItem1 As DevExpress.XtraBars.BarStaticItem
        ''' <summary>
        ''' Unlike the button items around it, this one carries an inline editor, so its value is
        ''' typed in place on the ribbon rather than chosen from a drop-down.
        ''' </summary>
        Friend WithEvents RenameTableItem1 As DevExpress.XtraSpreadsheet.UI.RenameTableItem
        Friend WithEvents SpreadsheetCommandBarCheckItem8 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarCheckItem9 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarCheckItem10 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarCheckItem11 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarCheckItem12 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarCheckItem13 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarCheckItem14 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        ''' <summary>
        ''' The table style gallery acts on the table that holds the current selection. When the
        ''' selection is outside every table, a chosen style has nothing to apply to.
        ''' </summary>
        Friend WithEvents GalleryTableStylesItem1 As DevExpress.XtraSpreadsheet.UI.GalleryTableStylesItem
        Friend WithEvents SpreadsheetCommandBarSubItem11 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        ''' <summary>
        ''' A gallery drop-down item is a button whose arrow opens its gallery in a pop-up, rather
        ''' than showing the gallery inline as the Gallery items do. The entry picked there is
        ''' applied through the command the item is bound to.
        ''' </summary>
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem1 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem2 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents SpreadsheetCommandBarSubItem12 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem3 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem4 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem5 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents SpreadsheetCommandBarSubItem13 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem6 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem7 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem8 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem9 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem10 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem11 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem12 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents SpreadsheetCommandBarButtonItem39 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem40 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem41 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        ''' <summary>
        ''' The chart layout and chart style galleries act on a chart rather than on cells. They
        ''' have a target only while a chart in the sheet is selected.
        ''' </summary>
        Friend WithEvents GalleryChartLayoutItem1 As DevExpress.XtraSpreadsheet.UI.GalleryChartLayoutItem
        Friend WithEvents GalleryChartStyleItem1 As DevExpress.XtraSpreadsheet.UI.GalleryChartStyleItem
        Friend WithEvents SpreadsheetCommandBarCheckItem15 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarButtonItem42 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem43 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem51 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem65 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem68 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem69 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem76 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        ''' <summary>
        ''' The function category items list worksheet functions in their drop-down, and picking one
        ''' starts entry of that function in the active cell. The list comes from the spreadsheet's
        ''' own function set, not from item links declared in this form.
        ''' </summary>
        Friend WithEvents FunctionsFinancialItem1 As DevExpress.XtraSpreadsheet.UI.FunctionsFinancialItem
        Friend WithEvents FunctionsCompatibilityItem1 As DevExpress.XtraSpreadsheet.UI.FunctionsCompatibilityItem
        Friend WithEvents SpreadsheetCommandBarButtonItem82 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem23 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarCheckItem26 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarButtonItem86 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem90 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem106 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        ''' <summary>
        ''' A font color item pairs a button with a color drop-down. The button part applies the
        ''' color it currently shows, and the drop-down part picks a new color.
        ''' </summary>
        Friend WithEvents ChangeFontColorItem1 As DevExpress.XtraSpreadsheet.UI.ChangeFontColorItem
        Friend WithEvents SpreadsheetCommandBarButtonItem112 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem119 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem27 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem126 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem127 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem128 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem129 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem130 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem29 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem131 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem132 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem133 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem134 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem135 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem136 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem20 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem21 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents SpreadsheetCommandBarButtonGalleryDropDownItem22 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonGalleryDropDownItem
        Friend WithEvents SpreadsheetCommandBarSubItem30 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem137 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem138 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        ''' <summary>
        ''' Format-as-table turns the selected cell range into a table with the chosen style. The
        ''' cell style gallery declared next changes only the look of the cells and creates no
        ''' table.
        ''' </summary>
        Friend WithEvents GalleryFormatAsTableItem1 As DevExpress.XtraSpreadsheet.UI.GalleryFormatAsTableItem
        Friend WithEvents GalleryChangeStyleItem1 As DevExpress.XtraSpreadsheet.UI.GalleryChangeStyleItem
        Friend WithEvents SpreadsheetCommandBarSubItem31 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem139 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem140 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem141 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem32 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem142 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem143 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem144 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem33 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem145 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem146 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem147 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem148 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem149 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem34 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem150 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem151 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem152 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem153 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem154 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem156 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem157 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        ''' <summary>
        ''' Like the font color item, this one pairs an apply button with a color drop-down. The
        ''' color goes to the active worksheet's tab instead of to cell text.
        ''' </summary>
        Friend WithEvents ChangeSheetTabColorItem1 As DevExpress.XtraSpreadsheet.UI.ChangeSheetTabColorItem
        Friend WithEvents SpreadsheetCommandBarCheckItem40 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarButtonItem155 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem158 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem159 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem35 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem160 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem161 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem162 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem163 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem164 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem36 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem165 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem166 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem167 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem168 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem37 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem169 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem170 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem171 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem172 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem173 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem174 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem38 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem175 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem176 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarCheckItem41 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarCheckItem
        Friend WithEvents SpreadsheetCommandBarButtonItem177 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem178 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarSubItem39 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarSubItem
        Friend WithEvents SpreadsheetCommandBarButtonItem179 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem180 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem181 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem182 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem183 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem184 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem185 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem186 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem187 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        Friend WithEvents SpreadsheetCommandBarButtonItem188 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        ''' <summary>
        ''' This is the last spreadsheet command item. All of the spreadsheet items above share the
        ''' one workbook shown in the form, so an edit made through any of them is seen by all the
        ''' others on their next state update.
        ''' </summary>
        Friend WithEvents SpreadsheetCommandBarButtonItem189 As DevExpress.XtraSpreadsheet.UI.SpreadsheetCommandBarButtonItem
        ''' <summary>
        ''' The spreadsheet command items reach sscMain through this controller. It enables,
        ''' disables and checks them to match the current selection. An item left out of its
        ''' BarItems collection is never updated and does not act on the spreadsheet.
        ''' </summary>
        Friend WithEvents SpreadsheetBarController1 As DevExpress.XtraSpreadsheet.UI.SpreadsheetBarController
        ''' <summary>
        ''' From here on, the buttons are plain BarButtonItem objects, not spreadsheet command
        ''' items, and no controller drives them. Whatever they do comes only from handlers on their
        ''' ItemClick event, and their Enabled and Visible states stay as code last set them. Any
        ''' Revit API work such a handler starts runs from a WinForms event, so the context rule
        ''' noted on m_uiDoc applies to it.
        ''' </summary>
        Friend WithEvents bbiModelElementsAll As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents bbiModelElementsView As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents bbiSLIndependentTags As DevExpress.XtraBars.BarButtonItem
        ''' <summary>
        ''' A plain sub item runs nothing itself. Its drop-down holds only the links added to it, so
        ''' an empty one opens with no entries.
        ''' </summary>
        Friend WithEvents BarSubItem7 As DevExpress.XtraBars.BarSubItem
        Friend WithEvents bbiAllInstanceElements As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents bbiAllInstanceElementsOfActiveView As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents bbiAllTypeElements As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents bbiAllTypesElementsOfActiveView As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents bbiDeleteSchedule As DevExpress.XtraBars.BarButtonItem
        ''' <summary>
        ''' A plain button can also open a menu. With ButtonStyle set to DropDown and a popup menu
        ''' assigned as its DropDownControl, the arrow shows that menu while the main part still
        ''' raises ItemClick.
        ''' </summary>
        Friend WithEvents bbiSLTextnotesTypes As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents BarSubItem8 As DevExpress.XtraBars.BarSubItem
        Friend WithEvents bbiSLDetailGroupInstances As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents bbiSLDetailGroupTypes As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents BarSubItem9 As DevExpress.XtraBars.BarSubItem
        ''' <summary>
        ''' Setting an item's Visibility to Never hides every link of that item at once. Setting
        ''' Enabled to False keeps it visible but inert. Neither one detaches the item's event
        ''' handlers.
        ''' </summary>
        Friend WithEvents bbiSLModelGroupInstances As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents bbiSLModelGroupTypes As DevExpress.XtraBars.BarButtonItem
        ''' <summary>
        ''' This button and the next one are separate items with separate ItemClick events. They
        ''' share no state through the bar system.
        ''' </summary>
        Friend WithEvents bbiColorToCode As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents bbiCodeToColor As DevExpress.XtraBars.BarButtonItem
        ''' <summary>
        ''' Shown only when ShowPopup is called or the menu is assigned to a control. Until then its
        ''' items cannot be reached.
        ''' </summary>
        Friend WithEvents PopupMenu1 As DevExpress.XtraBars.PopupMenu
        ''' <summary>
        ''' Each popup menu has its own ItemLinks. One bar item may be linked into several menus and
        ''' the ribbon at the same time. A change to the item itself, such as Caption or Enabled,
        ''' shows everywhere it is linked, while a link's own settings, such as BeginGroup, apply to
        ''' that link only.
        ''' </summary>
        Friend WithEvents PopupMenu2 As DevExpress.XtraBars.PopupMenu
        Friend WithEvents PopupMenu3 As DevExpress.XtraBars.PopupMenu
        Friend WithEvents PopupMenu4 As DevExpress.XtraBars.PopupMenu
        ''' <summary>
        ''' When an item's ItemShortcut is set, pressing that key raises ItemClick while the form
        ''' has focus. A handler on such a button then runs the same way from a key press as from a
        ''' mouse click.
        ''' </summary>
        Friend WithEvents bbiSLDimensionsTypes As DevExpress.XtraBars.BarButtonItem
        ''' <summary>
        ''' Setting a static item's Caption repaints it in place, which suits read-only text. As
        ''' with other WinForms UI state, change it only on the thread that created the form.
        ''' </summary>
        Friend WithEvents BarStaticItem4 As DevExpress.XtraBars.BarStaticItem
        Friend WithEvents BarStaticItem5 As DevExpress.XtraBars.BarStaticItem
        Friend WithEvents BarStaticItem6 As DevExpress.XtraBars.BarStaticItem
        ''' <summary>
        ''' The four static items are independent of each other. Each keeps its own Caption, and
        ''' updating one leaves the others as they were.
        ''' </summary>
        Friend WithEvents BarStaticItem7 As DevExpress.XtraBars.BarStaticItem
        ''' <summary>
        ''' Every bar, ribbon and docking control linked to this controller reads its look settings
        ''' from it. One change here restyles all of them together.
        ''' </summary>
        Friend WithEvents BarAndDockingController1 As DevExpress.XtraBars.BarAndDockingController

#Region "Variables"
        ''' <summary>
        ''' Revit API objects such as this UIDocument work only inside a Revit API context: an
        ''' external command, a Revit event, or an external event handler. If this form runs
        ''' modeless, a call through this field from a plain button Click handler raises an
        ''' exception. That work has to be handed to an external event instead.
        ''' </summary>
        Private m_uiDoc As Autodesk.Revit.UI.UIDocument
        ''' <summary>
        ''' Reads from this Document need no transaction. Any change to the model, such as writing
        ''' sheet edits back, must run inside an open Transaction on this same document, or Revit
        ''' throws. After the document is closed, this reference and every Element taken from it
        ''' stop being valid, and using them throws. Check IsValidObject before reusing it after a
        ''' long-lived form has been idle.
        ''' </summary>
        Private m_Doc As Autodesk.Revit.DB.Document

        ''' <summary>
        ''' Fields in this region have no initializer, so each one is Nothing until assigned. A
        ''' member that reads one of them before assignment raises a NullReferenceException.
        ''' </summary>
        Private m_customData As CustomData
        ''' <summary>
        ''' Nothing until assigned, like the other fields in this region. Any menu built from it
        ''' must cope with an empty or unassigned list.
        ''' </summary>
        Private m_MRU As Utils.MRUArrayList

        ''' <summary>
        ''' Nothing until assigned. Event handlers that use it must not run before it is set.
        ''' </summary>
        Private m_elementPreview As ElementPreview
        ''' <summary>
        ''' Nothing until assigned. If it is wired to controls, it must be set before those controls
        ''' raise their events.
        ''' </summary>
        Private m_shortcutContextMenu As ShortCutDevExpressUI.ShortcutContextMenu
        ''' <summary>
        ''' Nothing until assigned. If it is built after the controls it serves, shortcuts pressed
        ''' in between have no manager to go to.
        ''' </summary>
        Private m_shortcutManager As New ShortCutFramework.ShortcutManager
#End Region
    End Class
End Namespace
