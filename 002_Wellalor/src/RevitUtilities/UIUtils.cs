/*
 * Helpers for a Revit add-in's startup and ribbon. ValidateCulture maps Revit's LanguageType to a
 * culture code and, when exactly one of the application's Culture and UICulture matches it, copies
 * that one onto the other. AddRibbonPanel first calls AddRibbonTab so the tab exists, then reuses
 * a panel of the same name or creates one, so repeated calls with the same names are allowed.
 * CreateBitmapSourceFromBitmap turns a GDI+ bitmap into a WPF BitmapSource and frees the
 * intermediate GDI handle through the DeleteObject import.
 */
using Autodesk.Revit.UI;
using System;
namespace Wellalor.RevitUtilities
{
    using System.Drawing;

    using Autodesk.Revit.Exceptions;
    using Autodesk.Revit.UI;

    using Microsoft.VisualBasic.CompilerServices;

    using System.Linq;
    using System.Reflection.Emit;
    using System.Windows;
    using System.Windows.Interop;
    using System.Windows.Media.Imaging;

    /// <summary>
	/// Utility public shared methods related to Revit UIApplication.
	/// </summary>
	public class UIUtils
    {

        /// <summary>
        /// Set language culture of application runtime.
        /// </summary>
        public static void ValidateCulture(Autodesk.Revit.ApplicationServices.LanguageType languageType)
        {
            {
                // withBlock is the project's application object; only its Culture and UICulture
                // are read and changed below.
                var withBlock = My.MyProject.Application;
                string culture = "en";
                // Languages without a case here fall to default and get "en". The codes are either
                // two-letter names or full culture names, which is why both forms are compared
                // below.
                switch (languageType)
                {
                    case Autodesk.Revit.ApplicationServices.LanguageType.English_USA:
                    case Autodesk.Revit.ApplicationServices.LanguageType.English_GB:
                        {
                            culture = "en";
                            break;
                        }

                    case Autodesk.Revit.ApplicationServices.LanguageType.German:
                        {
                            culture = "de";
                            break;
                        }

                    case Autodesk.Revit.ApplicationServices.LanguageType.Spanish:
                        {
                            culture = "es";
                            break;
                        }

                    case Autodesk.Revit.ApplicationServices.LanguageType.French:
                        {
                            culture = "fr";
                            break;
                        }

                    case Autodesk.Revit.ApplicationServices.LanguageType.Italian:
                        {
                            culture = "it";
                            break;
                        }

                    case Autodesk.Revit.ApplicationServices.LanguageType.Dutch:
                        {
                            culture = "nl";
                            break;
                        }

                    // zh-CHS, zh-CHT and pt-BR are full names, so they can match only through
                    // Culture.Name or UICulture.Name, never through a two-letter name.
                    case Autodesk.Revit.ApplicationServices.LanguageType.Chinese_Simplified:
                        {
                            culture = "zh-CHS";
                            break;
                        }

                    case Autodesk.Revit.ApplicationServices.LanguageType.Chinese_Traditional:
                        {
                            culture = "zh-CHT";
                            break;
                        }

                    case Autodesk.Revit.ApplicationServices.LanguageType.Japanese:
                        {
                            culture = "ja";
                            break;
                        }

                    case Autodesk.Revit.ApplicationServices.LanguageType.Korean:
                        {
                            culture = "ko";
                            break;
                        }

                    case Autodesk.Revit.ApplicationServices.LanguageType.Russian:
                        {
                            culture = "ru";
                            break;
                        }

                    case Autodesk.Revit.ApplicationServices.LanguageType.Czech:
                        {
                            culture = "cs";
                            break;
                        }

                    case Autodesk.Revit.ApplicationServices.LanguageType.Polish:
                        {
                            culture = "pl";
                            break;
                        }

                    case Autodesk.Revit.ApplicationServices.LanguageType.Hungarian:
                        {
                            culture = "hu";
                            break;
                        }

                    case Autodesk.Revit.ApplicationServices.LanguageType.Brazilian_Portuguese:
                        {
                            culture = "pt-BR";
                            break;
                        }

                    default:
                        {
                            culture = "en";
                            break;
                        }
                }

                // A culture matches when its full Name or its two-letter ISO name equals the code,
                // compared case-sensitively. If Culture matches and UICulture does not, UICulture
                // takes Culture's full name: for German with Culture "de-DE" and UICulture
                // "en-US", UICulture becomes "de-DE". When both or neither match, nothing changes.
                if (Operators.CompareString(withBlock.Culture.Name, culture, false) == 0 | Operators.CompareString(withBlock.Culture.TwoLetterISOLanguageName, culture, false) == 0 && !(Operators.CompareString(withBlock.UICulture.Name, culture, false) == 0 | Operators.CompareString(withBlock.UICulture.TwoLetterISOLanguageName, culture, false) == 0))
                {
                    withBlock.ChangeUICulture(withBlock.Culture.Name);
                }
                else if (!(Operators.CompareString(withBlock.Culture.Name, culture, false) == 0 | Operators.CompareString(withBlock.Culture.TwoLetterISOLanguageName, culture, false) == 0) && Operators.CompareString(withBlock.UICulture.Name, culture, false) == 0 | Operators.CompareString(withBlock.UICulture.TwoLetterISOLanguageName, culture, false) == 0)
                {
                    // This is the reverse case, where UICulture matches and Culture does not. For
                    // French with Culture "en-US" and UICulture "fr-FR", Culture becomes "fr-FR".
                    withBlock.ChangeCulture(withBlock.UICulture.Name);
                }
            }
        }

        /// <summary>
        /// Add a ribbon tab 
        /// </summary>
        /// <exception cref="System.ArgumentException" />
        /// <exception cref="Autodesk.Revit.Exceptions.InvalidOperationException" />
        public static void AddRibbonTab(Autodesk.Revit.UI.UIControlledApplication application, string tabname)
        {
            // A null or empty name is rejected before Revit is called.
            if (string.IsNullOrEmpty(tabname))
            {
                throw new System.ArgumentException("Tab name cannot be empty");
            }
            // Only Revit's InvalidOperationException escapes. Every other failure of
            // CreateRibbonTab is ignored, and the method returns normally.
            try
            {
                application.CreateRibbonTab(tabname);
            }
            catch (Autodesk.Revit.Exceptions.InvalidOperationException ex)
            {
                Autodesk.Revit.Exceptions.InvalidOperationException excep = ex;
                throw excep;
            }
            catch (System.Exception)
            {
                // the tab is already there ,continue add panel
            }
        }
        /// <summary>
        ///  Add a ribbon Panel for the tab 
        /// </summary>
        /// <exception cref="System.ArgumentException" />
        /// <exception cref="Autodesk.Revit.Exceptions.InvalidOperationException" />
        public static Autodesk.Revit.UI.RibbonPanel AddRibbonPanel(Autodesk.Revit.UI.UIControlledApplication application, string tabname, string panelname)
        {
            // The tab is ensured before the panel name is checked, so a call with an empty panel
            // name still creates the tab before throwing.
            AddRibbonTab(application, tabname);
            if (string.IsNullOrEmpty(panelname))
            {
                throw new System.ArgumentException("Panel name cannot be empty");
            }
            // Panels are matched by exact, case-sensitive name. If one already exists on the tab
            // it is returned instead of creating a second.
            Autodesk.Revit.UI.RibbonPanel ribbonPanel = application.GetRibbonPanels(tabname).FirstOrDefault(it => Operators.CompareString(it.Name, panelname, false) == 0);
            if (ribbonPanel == null)
            {
                ribbonPanel = application.CreateRibbonPanel(tabname, panelname);
            }
            return ribbonPanel;
        }
        /// <summary>
        /// Create BitmapSource object from Bitmap
        /// </summary>
        /// <exception cref="System.ArgumentNullException" />
        public static System.Windows.Media.Imaging.BitmapSource CreateBitmapSourceFromBitmap(System.Drawing.Bitmap bitmap)
        {
            // Null is rejected with an ArgumentNullException that carries no parameter name.
            if (bitmap == null)
            {
                throw new System.ArgumentNullException();
            }
            // GetHbitmap creates a GDI bitmap handle that the caller owns. The finally block
            // releases it whether or not the conversion succeeds.
            System.IntPtr hBitmap = bitmap.GetHbitmap();
            try
            {
                // A null palette, Int32Rect.Empty and default size options convert the whole
                // bitmap at its own size.
                return System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(hBitmap, System.IntPtr.Zero, System.Windows.Int32Rect.Empty, System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions());
            }
            finally
            {
                DeleteObject(hBitmap);
            }
        }

        /// <summary>
        /// gdi32's DeleteObject frees the handle made by GetHbitmap; its return value is ignored.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("gdi32")]
        private static extern bool DeleteObject(System.IntPtr hObject);
    }
}
