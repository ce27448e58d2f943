/*
 * Wraps a project parameter element and its category binding so the bound categories can be edited
 * as text or one at a time, then written back to the active document's parameter bindings. The
 * constructor seeds `_catSet` from the given binding, or starts it empty when there is none.
 * `BoundCategoryList`, `BindOnCategory` and `IsBoundOnCategory` read and change `_catSet`. `Save`
 * then applies it to the binding map: it removes the binding, reinserts it or inserts a new one.
 * Every category lookup goes through `MyRegistry.ActiveUIDocument`, so that document must be open.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Wellalor.Tables.Data;
using Wellalor.Tables.Exceptions;
using Wellalor.Tables.RevitAddin.My;
using Wellalor.Tables.Utils;
using Wellalor.Tables.RevitAddin.Utils;

namespace Wellalor.Tables.RevitAddin.Data {
	public class ParameterBindingInProject  : ParameterBindingObject {
		private readonly CategorySet _catSet = null;

		public ParameterBindingInProject(ParameterElement pe, ElementBinding binding) : base(pe) {
			// A null binding means the parameter is not bound yet: the set starts empty and the
			// binding is treated as an instance binding, which is what `Save` later creates.
			if (binding == null) {
				_catSet = new CategorySet();
				_isType = false;
				return;
			}

			ElementBinding binding1 = binding as ElementBinding;
			if (binding1 != null) { 
				_catSet = binding1.Categories;
				_isType = binding1 is TypeBinding;
			} else {
				throw new InvalidArgumentException("invalid binding");
			}
		}

		public int BoundCategoryCount {
			get {
				return _catSet.Size;
			}
		}

		public string BoundCategoryList { 
			get {
				// Names are sorted so the text does not depend on set order, e.g. {Walls, Doors}
				// gives "Doors", separator, "Walls".
				var list = (from Category it in _catSet
							select it.Name).ToList();
				list.Sort();
				return String.Join(Constants.SeperatorInObjectList, list);
			}

			set {
				var catNames = new List<Category>();
				// A null or empty value clears the set. Names the document cannot resolve, or
				// whose lookup throws, are skipped.
				if (!String.IsNullOrEmpty(value)) {
					String[] names = value.Split(new[] { Constants.SeperatorInObjectList }, StringSplitOptions.RemoveEmptyEntries);
					foreach(var it in names) {
						try {
							var cat = MyRegistry.ActiveUIDocument.Document.Settings.Categories[it];
							if (cat != null) {
								catNames.Add(cat);
							}
						} catch(Exception exc) {
						}
					}

					// If every given name failed to resolve, the set is left untouched rather than
					// cleared, so unreadable text never unbinds the parameter.
					if ((names.Count() > 0 && catNames.Count == 0)) {
						return;
					}
				}

				_catSet.Clear();
				catNames.ForEach(it => _catSet.Insert(it));
			}
		}

		/// <summary>
		/// A category the document does not have counts as not bound.
		/// </summary>
		public Boolean IsBoundOnCategory(BuiltInCategory catid) {
			var category = Category.GetCategory(MyRegistry.ActiveUIDocument.Document, catid);
			return category == null ? false : _catSet.Contains(category);
		}

		/// <summary>
		/// Returns whether the set changed: `Insert` is false for a category already present, and
		/// `Erase` returns the count removed.
		/// </summary>
		public Boolean BindOnCategory(BuiltInCategory catid, Boolean bound) {
			var category = Category.GetCategory(MyRegistry.ActiveUIDocument.Document, catid);
			if (category != null) {
				if (bound) {
					return _catSet.Insert(category);
				} else {
					return _catSet.Erase(category) > 0;
				}
			}

			return false;
		}

		/// <summary>
		/// Choices for `BoundCategoryList` come from the registry's list of boundable categories.
		/// </summary>
		public override IEnumerable<SmartObject> GetSelectionList(ObjectAttribute objAttr, IEnumerable<SmartObject> sources) {
			if (objAttr.Name == "BoundCategoryList") {
				return MyRegistry.GetBoundableCategoryList();
			} else {
				return base.GetSelectionList(objAttr, sources); 
			}
		}

		public override string GetKeyString() {
			return UniqueId;
		}

		public override string GetDisplayString() {
			return Name;
		}

		/// <summary>
		/// Only the Revit source resolves, to this object itself.
		/// </summary>
		public override object GetObjectFromSource(AttributeSource source) {
			switch(source) {
				case AttributeSource.Revit:
					return this;

				default:
					throw new InvalidArgumentException(
								String.Format(My.Resources.Resources.ObjectAttribute_R003, source.ToString(), GetDisplayString()));
			}
		}

		public override Boolean Save() {
			var bindingMap = MyRegistry.ActiveUIDocument.Document.ParameterBindings;
			// An existing binding keeps its own kind (type or instance), because the old binding
			// object is reused; `_isType` only matters for a new binding.
			if (bindingMap.Contains(_definition)) {
				var old = bindingMap[_definition] as ElementBinding;
				if (old != null) {
					// Emptying the categories deletes the binding from the map.
					if (_catSet.Size == 0) {
						// removed from binding
						return bindingMap.Remove(_definition);
					} else {
						old.Categories = _catSet;
						return bindingMap.ReInsert(_definition, old, _parameterGroup);
					}
				} else {
					return false;
				}
			} else {
				// Without a binding and without categories there is nothing to write, so the
				// result is false.
				if (_catSet.Size == 0) {
					return false;
				} else {
					ElementBinding old = null;
					if (_isType) {
						old = new TypeBinding(_catSet);
					} else {
						old = new InstanceBinding(_catSet);
					}
					return bindingMap.Insert(_definition, old, _parameterGroup);
				}
			}
		}
	}
}
