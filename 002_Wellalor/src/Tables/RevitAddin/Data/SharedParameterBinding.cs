/*
 * Base for serialized shared-parameter entries that adds a binding kind and a parameter group.
 * Both are stored as XML attributes and are shown and edited through string properties. Each
 * setter looks up the registry selection whose key string equals the given text. If no selection
 * matches, the field keeps its value.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Xml.Serialization;
using log4net;
using Autodesk.Revit.DB;
using Wellalor.Tables.Data;
using Wellalor.Tables.RevitAddin.My;
using Wellalor.Tables.RevitAddin.Extensions;
using Wellalor.Tables.RevitAddin.Utils;

namespace Wellalor.Tables.RevitAddin.Data {
	public abstract class SharedParameterBinding : SharedParameterObject {
		[XmlAttribute]
		public Boolean _IsType = false;

		[XmlAttribute]
		public BuiltInParameterGroup _ParameterGroup;

		private static readonly ILog logger = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);

		/// <summary>
		/// The group starts as INVALID until a selection sets it.
		/// </summary>
		public SharedParameterBinding() {
			_ParameterGroup = BuiltInParameterGroup.INVALID;
		}

		[XmlIgnore]
		public String ParameterGroup {
			get {
				return LabelUtils.GetLabelFor(_ParameterGroup);
			}
			set {
				var selection = MyRegistry.GetParameterGroupSelection()
								.FirstOrDefault(it => it.GetKeyString() == value);
				if (selection != null) {
					// The selection's value is converted to an int and cast to the enum.
					_ParameterGroup = (BuiltInParameterGroup)System.Convert.ToInt32(selection.Value);
				}
			}
		}

		[XmlIgnore]
		public String BindingType {
			get {
				// The getter returns localized text, while the setter matches selection keys.
				if (!_IsType) {
					return My.Resources.Resources.Text_InstanceParameter;
				}

				return My.Resources.Resources.Text_TypeParameter;
			}
			set {
				var selection = MyRegistry.GetBindingTypeSelection()
								.FirstOrDefault(it => it.GetKeyString() == value);
				if (selection != null) {
					// The selection value converts to a bool that becomes `_IsType`, where true
					// means type parameter.
					Boolean bindingType = System.Convert.ToBoolean(selection.Value);
					_IsType = bindingType;
				}
			}
		}

		/// <summary>
		/// Supplies the selectable values for `ParameterGroup` and `BindingType`.
		/// </summary>
		public override IEnumerable<SmartObject> GetSelectionList(ObjectAttribute objAttr, IEnumerable<SmartObject> sources) {
			if (objAttr.Name == "ParameterGroup") {
				return MyRegistry.GetParameterGroupSelection();
			} else if (objAttr.Name == "BindingType") {
				return MyRegistry.GetBindingTypeSelection();
			} else {
				return base.GetSelectionList(objAttr, sources);
			}
		}
	}
}
