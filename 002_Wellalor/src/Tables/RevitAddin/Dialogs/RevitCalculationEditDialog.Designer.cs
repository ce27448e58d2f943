using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using DevExpress.XtraLayout.Utils;
using Microsoft.VisualBasic.CompilerServices;
using Wellalor.Tables;
using Wellalor.Tables.Data;
using Wellalor.Tables.RevitAddin.Data;
namespace Wellalor.Tables.RevitAddin.Dialogs;
[DesignerGenerated]
public class RevitCalculationEditDialog : global::Wellalor.Tables.Dialogs.CalculationEditDialog
{
	private IContainer components;

	internal static RevitCalculationEditDialog DefaultInstance;

	[DebuggerNonUserCode]
	protected override void Dispose(bool disposing)
	{
		if (disposing && components != null)
		{
			components.Dispose();
		}
		base.Dispose(disposing);
	}

	[DebuggerStepThrough]
	private void InitializeComponent()
	{
		components = new Container();
	}

	public RevitCalculationEditDialog(ObjectAttribute objAttribute, List<ObjectAttribute> attrlist)
		: base(objAttribute, attrlist)
	{
		InitializeComponent();
		if (objAttribute != null && objAttribute is global::Wellalor.Tables.RevitAddin.Data.ElementParameter)
		{
			global::Wellalor.Tables.RevitAddin.Data.ElementParameter elementParameter = (global::Wellalor.Tables.RevitAddin.Data.ElementParameter)objAttribute;
			lciJoinWithTypeParameter.Visibility = LayoutVisibility.Always;
            ceJointWithTypeParameter.Enabled = elementParameter.Joinable ?? false;
			ceJointWithTypeParameter.Checked = elementParameter.JoinedWithTypeParameter;
		}
	}

	protected override void DoWork()
	{
		if (ceJointWithTypeParameter.Enabled)
		{
			global::Wellalor.Tables.RevitAddin.Data.ElementParameter elementParameter = (global::Wellalor.Tables.RevitAddin.Data.ElementParameter)_objAttribute;
			elementParameter.JoinedWithTypeParameter = ceJointWithTypeParameter.Checked;
			if (elementParameter.JoinedWithTypeParameter)
			{
				_objAttribute.CalcFunction = null;
			}
		}
	}

	internal static bool IsDefaultInstanceNull()
	{
		return RevitCalculationEditDialog.DefaultInstance == null;
	}
}
