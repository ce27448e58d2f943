/*
 * Describes a shared parameter to be bound in the active project to a list of built-in categories,
 * stored for XML serialization. `BoundCategoryList` converts between that list and category names
 * in the document. `Apply` creates the definition and inserts an instance or type binding right
 * away. It reports the outcome as a single `ActionResult`, and turns exceptions into a failed
 * result that carries the exception text.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Xml.Serialization;
using log4net;
using Autodesk.Revit.DB;
using Wellalor.Tables.Data;
using Wellalor.Tables.Utils;
using Wellalor.Tables.RevitAddin.My;
using Wellalor.Tables.RevitAddin.Extensions;
using Wellalor.Tables.RevitAddin.Utils;

namespace Wellalor.Tables.RevitAddin.Data {
	public class SharedParameterInProject : SharedParameterBinding {
		/// <summary>
		/// Built-in ids are stored instead of names, so the serialized list does not depend on the
		/// document's category names.
		/// </summary>
		public List<BuiltInCategory> _CategorySet = null;
		private static readonly ILog logger = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);

		public SharedParameterInProject() : base() {
			_CategorySet = new List<BuiltInCategory>();
		}

		[XmlIgnore]
		public String BoundCategoryList {
			// Ids that have no category in the document are dropped. Names keep list order and are
			// not sorted.
			get {
				var list = (from it in _CategorySet
							let category = Category.GetCategory(MyRegistry.ActiveUIDocument.Document, it)
							select category != null ? category.Name : null into it1
							where it1 != null
							select it1).ToList();
				return String.Join(Constants.SeperatorInObjectList, list);
			}

			// Follows the same rules as the project binding: empty text clears the list,
			// unresolved names are skipped, and if every name fails the list is left unchanged.
			set {
				var catNames = new List<BuiltInCategory>();
				if (!String.IsNullOrEmpty(value)) {
					String[] names = value.Split(new[] { Constants.SeperatorInObjectList }, StringSplitOptions.RemoveEmptyEntries);
					foreach (var it in names) {
						try {
							var cat = MyRegistry.ActiveUIDocument.Document.Settings.Categories[it];
							if (cat != null) {
								catNames.Add(cat.GetBuiltinCategory());
							}
						} catch(Exception exc) {
						}
					}

					if (names.Count() > 0 && catNames.Count == 0) {
						// something wrong because the BoundCategory is not empty but no categoryset can be created
						return;
					}
				}

				_CategorySet = catNames;
			}
		}

		public override IEnumerable<SmartObject> GetSelectionList(ObjectAttribute objAttr, IEnumerable<SmartObject> sources) {
			if (objAttr.Name == "BoundCategoryList") {
				return MyRegistry.GetBoundableCategoryList();
			} else {
				return base.GetSelectionList(objAttr, sources);
			}
		}

		/// <summary>
		/// Returns null when there is no GUID or no category. Otherwise it returns exactly one
		/// result.
		/// </summary>
		public override IEnumerable<ActionResult> Apply() {			
			if (String.IsNullOrEmpty(GUID)) {
				return null;
			}

			if (_CategorySet.Count == 0) {
				return null;
			}

			var result = new List<ActionResult>();
			try {
				Guid guid;
				if (!Guid.TryParse(GUID, out guid)) {
					throw new Exceptions.ApplicationException("Invalid GUID");
				}
				var doc = MyRegistry.ActiveUIDocument.Document;				
				// A shared parameter element with the same GUID already in the document stops the
				// creation.
				if (doc.GetElements<SharedParameterElement>().FirstOrDefault(it => it.GuidValue.Equals(guid)) != null) {
					throw new Exceptions.ApplicationException("A shared parameter with the same GUID exists already");
				}
				var bindingMap = doc.ParameterBindings;
				var definition = CreateDefinition(doc);				
				if (definition == null) {
					throw new Exceptions.ApplicationException("Failed to create a definition");
				}

				if (bindingMap.Contains(definition)) {
					throw new Exceptions.ApplicationException("A same shared parameter exists already");
				}

				var newcategories = new CategorySet();
				// Categories are looked up by built-in id, and the `_IsType` flag then picks the
				// binding kind.
				_CategorySet.ForEach(it => newcategories.Insert(doc.Settings.Categories[it]));
				ElementBinding binding = null;
				if (_IsType) {
					binding = new TypeBinding(newcategories);
				} else {
					binding = new InstanceBinding(newcategories);
				}

				// If `Insert` returns false, the result is marked failed without a message.
				if (bindingMap.Insert(definition, binding, _ParameterGroup)) {
					result.Add(new ActionResult(this, ActionType.CreateSharedParameter, BoundCategoryList, true));
				} else {
					result.Add(new ActionResult(this, ActionType.CreateSharedParameter, BoundCategoryList, false));
				}
			} catch(Exception exc) {
				result.Add(new ActionResult(this, ActionType.CreateSharedParameter, BoundCategoryList, false, exc.ToString()));
			}

			return result;
		}

	}
}
