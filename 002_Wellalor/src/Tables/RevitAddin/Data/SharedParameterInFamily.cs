/*
 * Describes a shared parameter that is to be added to family files matched by search strings, with
 * an optional formula or default value. `Apply` changes nothing: it validates the GUID and returns
 * one pending create result per resolved family file. `AddToFile` then does the work on an opened
 * family document, using the GUID, group, binding kind and data type inherited from the base
 * classes.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using Autodesk.Revit.DB;
using log4net;
using Wellalor.Tables.Data;
using Wellalor.Tables.Exceptions;
using Wellalor.Tables.RevitAddin.Utils;

namespace Wellalor.Tables.RevitAddin.Data {
	public class SharedParameterInFamily : SharedParameterBinding {
		private List<Wellalor.Tables.Utils.FileSearchString> __FamilyFiles;
		private Object _Value;
		private String _Formula;
		private static readonly ILog logger = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);

		public List<Wellalor.Tables.Utils.FileSearchString> _FamilyFiles {
			get {
				return __FamilyFiles;
			}
			set {
				__FamilyFiles = value;
			}
		}
		/// <summary>
		/// Lists the search strings, one per line.
		/// </summary>
		public String FamilyFiles {
			get {
				var builder = new System.Text.StringBuilder();
				_FamilyFiles.ForEach(it => builder.AppendLine(it.ToString()));
				return builder.ToString();
			}
		}

		public Object Value {
			get {
				return _Value;
			}
			set {
				_Value = value;
			}
		}

		public String Formula {
			get {
				return _Formula;
			}
			set {
				_Formula = value;
			}
		}

		public SharedParameterInFamily() : base() {
			_FamilyFiles = new List<Wellalor.Tables.Utils.FileSearchString>();
		}

		/// <summary>
		/// Returns null, not an empty list, when the GUID is missing or unparseable or there are no
		/// search strings. A bad GUID is logged.
		/// </summary>
		public override IEnumerable<ActionResult> Apply() {
			if (String.IsNullOrEmpty(GUID)) {
				return null;
			}

			if (_FamilyFiles.Count == 0) {
				return null;
			}

			try {
				Guid.Parse(GUID);
			} catch (Exception exc) {
				logger.Error(String.Format("Bad format: {0}", GUID), exc);
				return null;
			}

			var result = new List<ActionResult>();
			// Each resolved family file gets one create result, marked successful.
			foreach (var file in RevitHelper.GetAllFamilyFiles(_FamilyFiles)) {
				result.Add(new ActionResult(this, ActionType.CreateSharedParameter, file, true));
			}

			return result;
		}

		/// <summary>
		/// `Guid.Parse` throws on a bad GUID, so the GUID must be valid here. A family that already
		/// has a parameter with this GUID is rejected.
		/// </summary>
		public void AddToFile(Document famdoc) {
			var famman = famdoc.FamilyManager;

			if (famman.get_Parameter(Guid.Parse(GUID)) != null) {
				throw new Exceptions.InvalidOperationException(My.Resources.Resources.SharedParameterInFamily_R003);
			}
			var definition = CreateDefinition(famdoc) as ExternalDefinition;
			if (definition == null) {
				throw new Exceptions.InvalidDataException("Failed to create a definition");
			}
			// The last argument is the instance flag, so it is the inverse of `_IsType`.
			var fampara = famman.AddParameter(definition, _ParameterGroup, _IsType == false);

			try {
				// A formula wins over a value. A value is used only if it converts to a non-empty
				// string.
				if (!String.IsNullOrEmpty(Formula)) {
					famman.SetFormula(fampara, Formula);
				} else if (!String.IsNullOrEmpty(Convert.ToString(Value))) {
					// Family values belong to types, so each type is made current in turn before
					// its value is set.
					foreach (FamilyType item in famman.Types) {
						famman.CurrentType = item;
						var dataType = MPTypeUtils.GetDataType(_DataType);
						// Doubles go through `SetValueString`, which parses the text as a display
						// value. Booleans are stored as 1 or 0. Other data types set nothing.
						if (dataType == typeof(double)) {
							famman.SetValueString(fampara, Convert.ToString(Value));
						} else if (dataType == typeof(string)) {
							famman.Set(fampara, Convert.ToString(Value));
						} else if (dataType == typeof(bool)) {
							famman.Set(fampara, Convert.ToBoolean(Value) ? 1 : 0);
						} else if (dataType == typeof(int)) {
							famman.Set(fampara, Convert.ToInt32(Value));
						}
					}
				}
			} catch (Exception exc) {
				// Any failure while setting the formula or value is rethrown wrapped, with the
				// cause attached.
				throw new Exceptions.InvalidOperationException("Failed to set default value or formula", exc);
			}
		}
	}
}
