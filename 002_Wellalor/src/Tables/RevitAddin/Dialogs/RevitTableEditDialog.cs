/*
 * A Revit-specific variant of the table edit dialog that adds behaviour on top of the base
 * dialog's handlers. After the base load runs, it listens for category changes on an
 * element-collection data-source editor and shows a warning when one happens. It opens a Revit
 * calculation editor for the selected attribute. It can also enable the edit-calculation button
 * for a single selected parameter attribute that can be joined.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics;
using System.Linq;
using System.Runtime.CompilerServices;
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.XtraEditors;
using Wellalor.Tables.Dialogs;
using Wellalor.Tables.Data;
using Wellalor.Tables.RevitAddin.Data;
using Wellalor.Tables.RevitAddin.My.Resources;
using Wellalor.Tables.Utils;
using DevExpress.XtraGrid.Views.Base;
using System.ComponentModel;
using System.Windows.Forms;
using DevExpress.XtraBars;

namespace Wellalor.Tables.RevitAddin.Dialogs
{
    [DesignerGenerated()]
    public class RevitTableEditDialog : TableEditDialog
    {
        private IContainer components;

        // Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components is not null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            SuspendLayout();
            // 
            // RevitTableEditDialog
            // 
            Name = "RevitTableEditDialog";
            ResumeLayout(false);
            PerformLayout();
        }

        public RevitTableEditDialog(Table t, DevExpress.Spreadsheet.IWorkbook wb = null) : base(t, wb)
        {

            // This call is required by the designer.
            InitializeComponent();
        }

        protected override void TableEditDialog_Load(object sender, EventArgs e)
        {
            base.TableEditDialog_Load(RuntimeHelpers.GetObjectValue(sender), e);

            // Only an ElementCollectionEditor gets the handler, so other data-source editors never
            // raise this warning.
            if (_dsEditor is ElementCollectionEditor ece)
            {
                ece.CategoryChanged += eleCategoryChanged;
            }
        }

        private void eleCategoryChanged()
        {
            Helper.ShowWarningDialog(Resources.RevitTableEditDialog_R001);
        }

        protected override void TableEditDialog_FormClosing(object sender, FormClosingEventArgs e)
        {
            base.TableEditDialog_FormClosing(RuntimeHelpers.GetObjectValue(sender), e);
        }

        protected override void bbiEditCalculationAttribute_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // Only the first selected row is used; if nothing is selected, indexing the empty
                // array throws and the catch below shows it in an error dialog.
                if (GridViewSelectedFields.GetRow(GridViewSelectedFields.GetSelectedRows()[0]) is ObjectAttribute atr)
                {
                    using RevitCalculationEditDialog ced = new(atr, _usedAttributes.ToList());
                    ced.ShowDialog(this);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var ex1 = ex;
                Helper.ShowErrorDialog(ex1);
                ProjectData.ClearProjectError();
            }
        }

        protected override void UpdateEditCalculationAttributeStatus()
        {
            base.UpdateEditCalculationAttributeStatus();

            // With zero or several selected rows, the base method's decision stands unchanged.
            if (GridViewSelectedFields.SelectedRowsCount == 1)
            {
                if (GridViewSelectedFields.GetRow(GridViewSelectedFields.GetSelectedRows()[0]) is ObjectAttribute ob)
                {
                    if (ob.Source == AttributeSource.Parameter && ob is ElementParameter ep)
                    {
                        // CheckJoinable runs against the full attribute list before Joinable is
                        // read, so the flag reflects the current attributes.
                        ep.CheckJoinable(_allAttributes.ToList());
                        // The |= can only turn the button on, never turn off what the base method
                        // enabled.
                        bbiEditCalculationAttribute.Enabled |= (bool)ep.Joinable;
                    }
                }
            }
        }
    }
}
