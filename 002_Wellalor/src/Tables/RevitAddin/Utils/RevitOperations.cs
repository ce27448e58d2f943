/*
 * Applies edits to a Revit model for objects picked in a spreadsheet-backed table: deleting
 * elements with a preview of everything Revit would remove with them, renaming elements from cell
 * values, clearing per-view graphic overrides, copying elements into other open documents, and
 * adding or removing instance void cuts. Each method that changes a model opens its own
 * Transaction on that document and commits or rolls it back before returning, so the methods share
 * no state and can be called in any order. Inputs come either as SmartObject wrappers unwrapped
 * with GetObject, or as a Worksheet whose Table maps selected rows to objects.
 */
namespace Wellalor.Tables.RevitAddin.Utils
{
    using Autodesk.Revit.DB;
    using Autodesk.Revit.UI;
    using DevExpress.Spreadsheet;
    using DevExpress.XtraEditors;
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using Wellalor.Tables.Data;
    using Wellalor.Tables.Exceptions;
    using Wellalor.Tables.Extensions;
    using Wellalor.Tables.RevitAddin;
    using Wellalor.Tables.RevitAddin.Data;
    using Wellalor.Tables.RevitAddin.Dialogs;
    using Wellalor.Tables.RevitAddin.Extensions;
    using Wellalor.Tables.RevitAddin.My;
    using Wellalor.Tables.RevitAddin.My.Resources;
    using Wellalor.Tables.RevitAddin.Utils;
    using Wellalor.Tables.Utils;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows.Forms;
    using ApplicationException = Wellalor.Tables.Exceptions.ApplicationException;
    using Table = Wellalor.Tables.Data.Table;
    using View = Autodesk.Revit.DB.View;

    /// <summary>
    /// Holds no state; every member is static and works only on the document and objects passed in.
    /// </summary>
    internal sealed class RevitOperations
    {
        /// <summary>
        /// Collects the elements to delete and previews each one's dependents. With no bound
        /// parameters among them, it deletes everything at once so the dialog can show the real
        /// count. Otherwise it defers all deletion until the user confirms twice. Returns true only
        /// when the outer transaction commits.
        /// </summary>
        public static bool DeleteElements(Document revitdoc, IEnumerable<SmartObject> objects)
        {
            List<DeletingLogItem> deleteLog = new List<DeletingLogItem>();
            Transaction transaction = new Transaction(revitdoc, string.Format(Resources.MainForm_R009, MyProject.Application.Info.Title));
            try
            {
                transaction.Start();
                List<ElementId> elementIds = new List<ElementId>();
                List<ParameterElement> boundParameters = new List<ParameterElement>();
                // GetObject unwraps each row object; only Category, ParameterBindingInProject and
                // Element values produce an element, and anything else becomes null through the
                // cast at the else branch and is ignored.
                foreach (object objectValue in objects.Select<SmartObject, object>(it => it.GetObject()))
                {
                    Element element = null;
                    bool isBoundParameter = false;
                    if (objectValue is Category)
                    {
                        Category category = (Category)objectValue;
                        // Categories with a negative id are skipped, so only categories with a
                        // non-negative id are resolved to an element and deleted.
                        if (category.Id.GetValue() < 0L)
                        {
                            continue;
                        }
                        element = revitdoc.GetElement(category.Id);
                    }
                    else if (objectValue is ParameterBindingInProject)
                    {
                        ParameterBindingInProject project = (ParameterBindingInProject)objectValue;
                        // The binding is resolved through its UniqueId; an unresolved id leaves
                        // element null and the object is skipped.
                        element = revitdoc.GetElement(project.UniqueId);
                        // A parameter that is still bound to categories is held back for a second
                        // confirmation. Setting isBoundParameter also skips the sub-transaction
                        // preview for it.
                        if ((project.BoundCategoryCount > 0) && (element != null))
                        {
                            boundParameters.Add((ParameterElement)element);
                            isBoundParameter = true;
                        }
                    }
                    else
                    {
                        element = objectValue as Element;
                    }
                    if (element != null)
                    {
                        elementIds.Add(element.Id);
                        // A null second argument marks a directly selected element in the log;
                        // dependents found below are logged with this element as their parent.
                        deleteLog.Add(new DeletingLogItem(element, null));
                        if (!isBoundParameter)
                        {
                            List<ElementId> dependentIds = new List<ElementId>();
                            // Preview step: Delete returns every id Revit removes, including the
                            // element itself, and the rollback restores them all, so nothing is
                            // actually deleted here.
                            SubTransaction subTransaction = new SubTransaction(revitdoc);
                            try
                            {
                                subTransaction.Start();
                                dependentIds = (List<ElementId>)revitdoc.Delete(element.Id);
                                subTransaction.RollBack();
                            }
                            finally
                            {
                                if (subTransaction != null)
                                {
                                    subTransaction.Dispose();
                                }
                            }
                            // The returned ids include the element's own id, so a count of 1 means
                            // no dependents. For example, a wall with two hosted doors returns 3
                            // ids and logs 2 dependents.
                            if (dependentIds.Count > 1)
                            {
                                using (List<ElementId>.Enumerator enumerator = dependentIds.GetEnumerator())
                                {
                                    while (enumerator.MoveNext())
                                    {
                                        ElementId id = enumerator.Current;
                                        if (element.Id.GetValue() != id.GetValue())
                                        {
                                            // Lookup works because the sub-transaction was rolled
                                            // back, so the dependents exist again.
                                            Element dependent = revitdoc.GetElement(id);
                                            if (dependent != null)
                                            {
                                                deleteLog.Add(new DeletingLogItem(dependent, element));
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                // If nothing resolved to an element, control falls through to the rollback below
                // and the method returns false.
                if (elementIds.Count > 0)
                {
                    string message = string.Format(Resources.MainForm_R001, elementIds.Count);
                    // Without bound parameters the delete runs now, inside the still-open
                    // transaction, so the message reports cascaded deletions. A later non-Yes
                    // answer reaches the rollback at the end, which undoes it.
                    if (boundParameters.Count == 0)
                    {
                        List<ElementId> deletedIds = (List<ElementId>)revitdoc.Delete(elementIds);
                        message = string.Format(Resources.MainForm_R001, deletedIds.Count);
                        // Example: 3 selected ids that delete 5 elements give the R002 message
                        // with 5 and 2.
                        if (deletedIds.Count > elementIds.Count)
                        {
                            message = string.Format(Resources.MainForm_R002, deletedIds.Count, deletedIds.Count - elementIds.Count);
                        }
                    }
                    // The form lists the log entries gathered above, directly selected elements
                    // and their dependents alike.
                    FormDeletion deletion = new FormDeletion(deleteLog);
                    try
                    {
                        deletion.LabelControl1.Text = message;
                        if (deletion.ShowDialog() == DialogResult.Yes)
                        {
                            // With bound parameters present nothing has been deleted yet, and a
                            // second prompt names those parameters, joined with semicolons.
                            if (boundParameters.Count > 0)
                            {
                                string parameterNames = string.Join(";", boundParameters.Select<ParameterElement, string>(it => it.Name));
                                if (XtraMessageBox.Show("Are you sure you want to delete the following parameters? All data associated with these parameters will be lost.\r\n" + parameterNames, "Delete Parameter", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) == DialogResult.Yes)
                                {
                                    BindingMap parameterBindings = MyRegistry.ActiveUIDocument.Document.ParameterBindings;
                                    foreach (ParameterElement parameter in boundParameters)
                                    {
                                        // Each definition's binding is removed from the map before
                                        // its ParameterElement is deleted.
                                        parameterBindings.Remove(parameter.GetDefinition());
                                        revitdoc.Delete(parameter.Id);
                                    }
                                    // Deleting the parameters may already have removed some
                                    // collected elements, so only ids that still resolve are
                                    // passed to the second Delete.
                                    List<ElementId> remainingIds = elementIds.Where(it => revitdoc.GetElement(it) != null).ToList<ElementId>();
                                    if (remainingIds.Count > 0)
                                    {
                                        revitdoc.Delete(remainingIds);
                                    }
                                    transaction.Commit();
                                    return true;
                                }
                                // Declining the second prompt discards the whole transaction, so
                                // no element from the selection is deleted.
                                transaction.RollBack();
                                return false;
                            }
                            transaction.Commit();
                            return true;
                        }
                    }
                    finally
                    {
                        if (deletion != null)
                        {
                            deletion.Dispose();
                        }
                    }
                }
                // Reached when nothing was collected or the first dialog was not answered Yes; the
                // rollback also undoes the early delete made when there were no bound parameters.
                transaction.RollBack();
                return false;
            }
            finally
            {
                if (transaction != null)
                {
                    transaction.Dispose();
                }
            }
        }

        /// <summary>
        /// Renames each selected element to the text in the selected column of its row, inside one
        /// transaction. Returns false only when there is no table or no selected row; otherwise it
        /// returns true, even if nothing was renamed.
        /// </summary>
        public static bool RenameElements(Document revitdoc, Worksheet worksheet)
        {
            Table table = worksheet.GetTable(null);
            if (table == null)
            {
                return false;
            }
            // Keys are worksheet row indexes; rows that map to more than one object are skipped
            // below, because a single name cannot be assigned to several elements.
            Dictionary<int, IEnumerable<SmartObject>> selectedObjectsWithRowindex = table.GetSelectedObjectsWithRowindex(false, false);
            if (selectedObjectsWithRowindex.Count == 0)
            {
                return false;
            }
            // The left column of the current selection is the column the new names are read from,
            // for every row.
            int leftColumnIndex = worksheet.SelectedCell.LeftColumnIndex;
            // Batches sheet changes while rows are refreshed; EndUpdate sits in the finally block
            // so the workbook is never left suspended after an exception.
            worksheet.Workbook.BeginUpdate();
            try
            {
                bool renamed = false;
                bool failed = false;
                using (Transaction transaction = new Transaction(revitdoc, string.Format(Resources.MainForm_R003, MyProject.Application.Info.Title)))
                {
                    transaction.Start();
                    foreach (KeyValuePair<int, IEnumerable<SmartObject>> pair in selectedObjectsWithRowindex)
                    {
                        int key = pair.Key;
                        if (pair.Value.Count<SmartObject>() == 1)
                        {
                            Element element = pair.Value.First<SmartObject>().GetObject() as Element;
                            if (element != null)
                            {
                                Cell cell = worksheet[key, leftColumnIndex];
                                string newName = cell.Value.ToString();
                                // A false third argument makes this a binary, case-sensitive
                                // comparison, so "Wall 1" to "wall 1" counts as a change and is
                                // applied.
                                if (Operators.CompareString(element.Name, newName, false) != 0)
                                {
                                    try
                                    {
                                        element.Name = newName;
                                        renamed = true;
                                        // The row is rebuilt from the renamed element so the sheet
                                        // shows Revit's accepted name.
                                        table.UpdateDataRow(worksheet, key, new ElementObject(element, null), true, true);
                                    }
                                    catch (Exception exception1)
                                    {
                                        // A failed rename is recorded on its own cell and the loop
                                        // continues with the other rows.
                                        ProjectData.SetProjectError(exception1);
                                        Exception ex = exception1;
                                        cell.AddException(ex);
                                        failed = true;
                                        ProjectData.ClearProjectError();
                                    }
                                }
                            }
                        }
                    }
                    // Commits only if at least one rename succeeded; when every attempt failed or
                    // nothing differed, the rollback leaves the model untouched.
                    if (renamed)
                    {
                        transaction.Commit();
                    }
                    else
                    {
                        transaction.RollBack();
                    }
                }
                // The warning is shown after the transaction is closed, once for all failed rows.
                if (failed)
                {
                    MessageBox.Show(Resources.RevitOperations_R003, MyProject.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
            finally
            {
                worksheet.Workbook.EndUpdate();
            }
            return true;
        }

        /// <summary>
        /// Clears per-element graphic overrides in the active graphical view by applying a default
        /// OverrideGraphicSettings. Returns false without opening a transaction when there is no
        /// active graphical view. Unlike the other methods, it takes raw objects rather than
        /// SmartObjects.
        /// </summary>
        public static bool ResetGraphicsOverride(UIDocument revituidoc, IEnumerable<object> objects)
        {
            View activeGraphicalView = revituidoc.ActiveGraphicalView;
            if (activeGraphicalView == null)
            {
                return false;
            }
            using (Transaction transaction = new Transaction(revituidoc.Document, string.Format(Resources.MainForm_R013, MyProject.Application.Info.Title)))
            {
                transaction.Start();
                int resetCount = 0;
                foreach (object item in objects)
                {
                    Element element = item as Element;
                    // Only elements not owned by a view are reset; view-specific elements such as
                    // annotations are skipped.
                    if ((element != null) && (element.OwnerViewId == ElementId.InvalidElementId))
                    {
                        OverrideGraphicSettings ogs = new OverrideGraphicSettings();
                        activeGraphicalView.SetElementOverrides(element.Id, ogs);
                        resetCount = checked(resetCount + 1);
                    }
                }
                // The transaction commits even when nothing was reset; the return value tells
                // whether any element was touched.
                transaction.Commit();
                return (resetCount > 0);
            }
        }

        /// <summary>
        /// Lets the user pick other open, non-linked documents and copies the table's selected
        /// elements into each of them at the same coordinates. Every failure, including an empty
        /// choice, is shown through Helper.ShowErrorDialog instead of being thrown to the caller.
        /// </summary>
        public static void CopyElements(Worksheet worksheet, Document RevitDBDocument)
        {
            List<DocumentItem> set = new List<DocumentItem>();
            foreach (Document current in RevitDBDocument.Application.Documents)
            {
                // The source document is excluded by a case-sensitive title match, so any other
                // open document with the same title is excluded too.
                if ((Operators.CompareString(current.Title, RevitDBDocument.Title, false) != 0) && !current.IsLinked)
                {
                    set.Add(new DocumentItem(current, DocumentType.Document));
                }
            }
            try
            {
                List<DocumentItem> set3;
                if (set.Count <= 0)
                {
                    // This is the project's ApplicationException alias; it is caught by the outer
                    // handler and shown as an error dialog.
                    throw new ApplicationException(Resources.RevitOperations_R004);
                }
                using (DocumentsSelectionDialog dialog = new DocumentsSelectionDialog(set))
                {
                    if (dialog.ShowDialog() != DialogResult.OK)
                    {
                        // Cancelling the dialog returns silently, with no message.
                        return;
                    }
                    set3 = dialog.SelectedDocuments;
                }
                if (set3.Count == 0)
                {
                    throw new ApplicationException(Resources.RevitOperations_R005);
                }
                IEnumerable<SmartObject> objects = worksheet.GetTable(null).GetSelectedObjects(false, false);
                // Only ElementObject rows carry a Revit element id; other SmartObject kinds are
                // dropped from the copy.
                List<ElementId> elementIds = objects.Where(it => it is ElementObject).Cast<ElementObject>().Select(it => it.Element.Id).ToList<ElementId>();
                if (elementIds.Count == 0)
                {
                    throw new ApplicationException(Resources.RevitOperations_R006);
                }
                string str = Resources.RevitOperations_TEXT_TransferError;
                CopyPasteOptions options = new CopyPasteOptions();
                // Targets are processed in order, each with its own transaction. A failure wraps
                // the error with the transfer-error text and stops the remaining targets, while
                // copies already committed to earlier targets stay.
                foreach (DocumentItem item in set3)
                {
                    try
                    {
                        using (Transaction transaction = new Transaction(item.Document, string.Format(Resources.RevitOperations_R009, MyProject.Application.Info.Title, item.Title)))
                        {
                            transaction.Start();
                            // Transform.Identity keeps the copies at the source coordinates; the
                            // options object is left at its defaults.
                            ElementTransformUtils.CopyElements(RevitDBDocument, elementIds, item.Document, Transform.Identity, options);
                            transaction.Commit();
                        }
                    }
                    catch (Exception exception1)
                    {
                        ProjectData.SetProjectError(exception1);
                        Exception inner = exception1;
                        throw new ApplicationException(str, inner);
                    }
                }
                // The confirmation is shown only after every chosen document has received the
                // copies.
                MessageBox.Show(Resources.RevitOperations_strLog);
            }
            catch (Exception exception2)
            {
                ProjectData.SetProjectError(exception2);
                Exception ex = exception2;
                Helper.ShowErrorDialog(ex, null);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Adds a void cut between each family instance and its Host when the host can be cut, the
        /// instance is a void-cutting element, and no such cut exists yet. Objects that are not
        /// family instances or have no host are skipped. Always commits and returns true, even if
        /// nothing changed.
        /// </summary>
        public static bool CutWithHost(Document revitdoc, IEnumerable<SmartObject> objects)
        {
            using (Transaction transaction = new Transaction(revitdoc, "Cut with Host"))
            {
                transaction.Start();
                using (IEnumerator<SmartObject> enumerator = objects.GetEnumerator())
                {
                    while (enumerator.MoveNext())
                    {
                        FamilyInstance instance = enumerator.Current.GetObject() as FamilyInstance;
                        if ((instance != null) && (instance.Host != null))
                        {
                            Element host = instance.Host;
                            // The existence check makes repeated calls harmless, because a cut
                            // already present is not added again.
                            if ((InstanceVoidCutUtils.CanBeCutWithVoid(host) && InstanceVoidCutUtils.IsVoidInstanceCuttingElement(instance)) && !InstanceVoidCutUtils.InstanceVoidCutExists(host, instance))
                            {
                                InstanceVoidCutUtils.AddInstanceVoidCut(revitdoc, host, instance);
                            }
                        }
                    }
                }
                transaction.Commit();
                return true;
            }
        }

        /// <summary>
        /// Mirror of CutWithHost: removes the instance void cut from the Host only where one
        /// exists, and always commits and returns true.
        /// </summary>
        public static bool UnCutWithHost(Document revitdoc, IEnumerable<SmartObject> objects)
        {
            using (Transaction transaction = new Transaction(revitdoc, "Un-Cut with Host"))
            {
                transaction.Start();
                using (IEnumerator<SmartObject> enumerator = objects.GetEnumerator())
                {
                    while (enumerator.MoveNext())
                    {
                        FamilyInstance instance = enumerator.Current.GetObject() as FamilyInstance;
                        if ((instance != null) && (instance.Host != null))
                        {
                            Element host = instance.Host;
                            if ((InstanceVoidCutUtils.CanBeCutWithVoid(host) && InstanceVoidCutUtils.IsVoidInstanceCuttingElement(instance)) && InstanceVoidCutUtils.InstanceVoidCutExists(host, instance))
                            {
                                InstanceVoidCutUtils.RemoveInstanceVoidCut(revitdoc, host, instance);
                            }
                        }
                    }
                }
                transaction.Commit();
                return true;
            }
        }

        /// <summary>
        /// Like CutWithHost, but the host is found by geometric intersection instead of the
        /// instance's Host property, so free-standing void instances can cut too.
        /// </summary>
        public static bool CutWithGeomHost(Document revitdoc, IEnumerable<SmartObject> objects)
        {
            using (Transaction transaction = new Transaction(revitdoc, "Cut with Geom. Host"))
            {
                transaction.Start();
                using (IEnumerator<SmartObject> enumerator = objects.GetEnumerator())
                {
                    while (enumerator.MoveNext())
                    {
                        FamilyInstance instance = enumerator.Current.GetObject() as FamilyInstance;
                        if ((instance != null) && InstanceVoidCutUtils.IsVoidInstanceCuttingElement(instance))
                        {
                            // The result can be null or empty; either case leaves this instance
                            // without a cut.
                            List<Element> list = RevitHelper.ElementsIntersectWith(instance, false, null);
                            if ((list != null) && (list.Count != 0))
                            {
                                foreach (Element host in list)
                                {
                                    if (InstanceVoidCutUtils.CanBeCutWithVoid(host) && !InstanceVoidCutUtils.InstanceVoidCutExists(host, instance))
                                    {
                                        InstanceVoidCutUtils.AddInstanceVoidCut(revitdoc, host, instance);
                                        // The break means at most one element is cut per instance:
                                        // the first intersecting element, in list order, that can
                                        // be cut and is not already cut.
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
                transaction.Commit();
                return true;
            }
        }

        /// <summary>
        /// Mirror of CutWithGeomHost: removes at most one existing void cut per instance, from the
        /// first intersecting element that has one. Always commits and returns true.
        /// </summary>
        public static bool UnCutWithGeomHost(Document revitdoc, IEnumerable<SmartObject> objects)
        {
            using (Transaction transaction = new Transaction(revitdoc, "Un-Cut with geom. Host"))
            {
                transaction.Start();
                using (IEnumerator<SmartObject> enumerator = objects.GetEnumerator())
                {
                    while (enumerator.MoveNext())
                    {
                        FamilyInstance instance = enumerator.Current.GetObject() as FamilyInstance;
                        if (instance != null)
                        {
                            // Intersections are computed before the void-cutting test, so they are
                            // also computed for instances that are then skipped.
                            List<Element> list = RevitHelper.ElementsIntersectWith(instance, false, null);
                            if (((list != null) && (list.Count != 0)) && InstanceVoidCutUtils.IsVoidInstanceCuttingElement(instance))
                            {
                                foreach (Element element in list)
                                {
                                    if (InstanceVoidCutUtils.CanBeCutWithVoid(element) && InstanceVoidCutUtils.InstanceVoidCutExists(element, instance))
                                    {
                                        InstanceVoidCutUtils.RemoveInstanceVoidCut(revitdoc, element, instance);
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
                transaction.Commit();
                return true;
            }
        }
    }
}
