#Region "Imports"

Imports System
Imports System.Runtime.CompilerServices

Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraBars.Docking
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.Utils
Imports DevExpress.DataProcessing

Imports Autodesk.Revit.DB

Imports Enums = Wellalor.RevitAddin.Tables.Enums
Imports Tables = Wellalor.RevitAddin.Tables
Imports UI = Wellalor.RevitAddin.Tables.UI
Imports Wellalor.RevitAddin.Tables.ExtensionMethods
Imports Wellalor.RevitAddin.Tables.Extensions
Imports DevExpress.Utils.Menu
Imports VB = Microsoft.VisualBasic
Imports DevExpress.XtraRichEdit.Commands

Imports Colors = System.Drawing.Color
Imports Wellalor.RevitAddin.Tables.Properties


#End Region ' Imports

Namespace Wellalor.RevitAddin.Tables.Dialogs

  Partial Public Class MainForm
    Inherits RibbonForm

#Region "Datamembers"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Each accessor is Shared and takes the form as Object, so any code in this assembly that
    ''' holds only an untyped reference can reach a ribbon member without casting to MainForm first.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetStylesRibbonPageGroup1(form As Object) As Object
      ' The form argument must be a MainForm or a subclass of it. Any other object makes
      ' DirectCast throw InvalidCastException. Nothing passes the cast but then fails with
      ' NullReferenceException when the field is read.
      Return DirectCast(form, MainForm).StylesRibbonPageGroup1
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetNumberRibbonPageGroup1(form As Object) As Object
      Return DirectCast(form, MainForm).NumberRibbonPageGroup1
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetAlignmentRibbonPageGroup1(form As Object) As Object
      Return DirectCast(form, MainForm).AlignmentRibbonPageGroup1
    End Function

    ''' <summary>
    ''' Friend limits these accessors to this assembly. Code outside it cannot reach the ribbon
    ''' members through them.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetCommonRibbonPageGroup1(form As Object) As Object
      ' Example: with f holding a MainForm, GetCommonRibbonPageGroup1(f) returns exactly what
      ' f.CommonRibbonPageGroup1 holds at that moment. A second call returns the same value unless
      ' the field was assigned in between.
      Return DirectCast(form, MainForm).CommonRibbonPageGroup1
    End Function

    ''' <summary>
    ''' Because the method is Shared, it needs no instance of its own. The only form it reads from
    ''' is the one passed in, so passing a different MainForm reads that form's field instead.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetClipboardRibbonPageGroup1(form As Object) As Object
      ' A subclass of MainForm passes the cast, and the value then comes from the field declared
      ' on MainForm inside that object.
      Return DirectCast(form, MainForm).ClipboardRibbonPageGroup1
    End Function

    ''' <summary>
    ''' The JIT keeps this accessor out of line, so the call stays a separate frame that shows up
    ''' under its own name in stack traces and profiler output.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetChangeFontNameItem1(form As Object) As Object
      ' The declared return type is Object whatever the field's type is. With Option Strict On, a
      ' caller must cast the result before using any member of it.
      Return DirectCast(form, MainForm).ChangeFontNameItem1
    End Function

    ''' <summary>
    ''' With Option Strict Off, a caller may late-bind on the returned Object. A member name the
    ''' object does not have then fails only at run time, with MissingMemberException.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarButtonGroup1(form As Object) As Object
      ' A caller that casts the result with TryCast instead of DirectCast gets Nothing rather than
      ' an InvalidCastException when the object is not of the expected type.
      Return DirectCast(form, MainForm).BarButtonGroup1
    End Function

    ''' <summary>
    ''' The body does not check whether the form is disposed or closed. It returns whatever the
    ''' field holds at that moment.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetChangeFontSizeItem1(form As Object) As Object
      ' If the field is renamed, this line stops compiling, so the accessor's name and the field's
      ' suffix get changed together.
      Return DirectCast(form, MainForm).ChangeFontSizeItem1
    End Function

    ''' <summary>
    ''' The numeric suffixes are not contiguous, so this accessor sits among low-numbered ones.
    ''' Always match an accessor to a member by its full name, never by its position in this list.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem95(form As Object) As Object
      ' Button items 95, 110, 120, 115, 116 and 122 all come before button item 1. In that run,
      ' 120 is listed ahead of 115 and 116.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem95
    End Function

    ''' <summary>
    ''' BarButtonGroup2 comes right after button item 95. The group accessors are spread through the
    ''' list rather than kept together.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarButtonGroup2(form As Object) As Object
      ' A field that has not been assigned yet still holds its default Nothing. The accessor
      ' returns that Nothing without throwing, so test the result before using it.
      Return DirectCast(form, MainForm).BarButtonGroup2
    End Function

    ''' <summary>
    ''' Check items 29, 28 and 30 form the first group of check items here. Check items 1 to 15
    ''' follow much later in the list.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem29(form As Object) As Object
      ' Like every accessor here, this one is a single cast plus a single field read, with no
      ' lock, allocation or side effect. Calling it often costs almost nothing.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem29
    End Function

    ''' <summary>
    ''' Check item 28 comes after 29 here. The order of the accessors does not follow their
    ''' suffixes.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem28(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem28
    End Function

    ''' <summary>
    ''' Check item 30 closes the first group of check items before the next bar button groups.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem30(form As Object) As Object
      ' No value is cached between calls. A caller that keeps the returned object still holds the
      ' old one if the field is later assigned another.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem30
    End Function

    ''' <summary>
    ''' BarButtonGroup3 through BarButtonGroup5 come next, one after another, each reading only its
    ''' own field.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarButtonGroup3(form As Object) As Object
      ' If form is a MainForm but this field is Nothing, the result is Nothing rather than an
      ' exception. Only the cast can throw.
      Return DirectCast(form, MainForm).BarButtonGroup3
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarButtonGroup4(form As Object) As Object
      ' The accessor returns the field's value and nothing more. It sets no property on the
      ' returned object and raises no event.
      Return DirectCast(form, MainForm).BarButtonGroup4
    End Function

    ''' <summary>
    ''' BarButtonGroup5 comes right before check item 32.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarButtonGroup5(form As Object) As Object
      ' Example: passing a MainForm whose BarButtonGroup5 has been assigned returns that object.
      ' Passing the same form before the assignment returns Nothing.
      Return DirectCast(form, MainForm).BarButtonGroup5
    End Function

    ''' <summary>
    ''' In this list the check items jump from 30 to 32 and from 33 to 35. No accessor here reads
    ''' check item 31 or 34.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem32(form As Object) As Object
      ' Each accessor reads exactly one field. No accessor here walks the form's members by name
      ' at run time.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem32
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem33(form As Object) As Object
      ' The result depends on which form is passed in. Two MainForm instances give two independent
      ' answers for the same accessor.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem33
    End Function

    ''' <summary>
    ''' Check item 35 comes after 33 in this list. Check item 36 follows after BarButtonGroup6.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem35(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem35
    End Function

    ''' <summary>
    ''' BarButtonGroup6 is followed in this list by BarButtonGroup8. No accessor in the list reads a
    ''' group with suffix 7.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarButtonGroup6(form As Object) As Object
      Return DirectCast(form, MainForm).BarButtonGroup6
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem36(form As Object) As Object
      ' The method has no overloads. The form parameter is the only input, and it is passed by
      ' value.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem36
    End Function

    ''' <summary>
    ''' Button item 110 is the first of several high-numbered button items that sit between the
    ''' groups, ahead of the low-numbered run.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem110(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem110
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarButtonGroup8(form As Object) As Object
      ' BarButtonGroup8 sits between button items 110 and 120, which keeps the pattern of groups
      ' interleaved with the items near them.
      Return DirectCast(form, MainForm).BarButtonGroup8
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem120(form As Object) As Object
      ' The field is read directly, so a caller sees the current value even if it changed after
      ' the form was built.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem120
    End Function

    ''' <summary>
    ''' BarButtonGroup9 is followed by sub item 26, the highest-numbered sub item in this list. The
    ''' other sub items run from 1 to 13 further down.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarButtonGroup9(form As Object) As Object
      Return DirectCast(form, MainForm).BarButtonGroup9
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarSubItem26(form As Object) As Object
      ' Sub item 26 is read the same way as the button items. The method name alone tells which
      ' accessor returns a sub item.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarSubItem26
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem115(form As Object) As Object
      ' Button items 115 and 116 are listed after 120 and before 122, so scanning in numeric order
      ' will miss them.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem115
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem116(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem116
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem122(form As Object) As Object
      ' Button item 122 is the last of the high-numbered button items before the low-numbered ones
      ' begin.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem122
    End Function

    ''' <summary>
    ''' BarButtonGroup10 is the last group accessor in this file. After it the list moves on to sub
    ''' item 1 and button item 1.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarButtonGroup10(form As Object) As Object
      Return DirectCast(form, MainForm).BarButtonGroup10
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarSubItem1(form As Object) As Object
      ' From here on, sub items 1 to 13 appear in rising order, each placed before the button
      ' items that follow it.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarSubItem1
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem1(form As Object) As Object
      ' Example: GetSpreadsheetCommandBarButtonItem1(f) with f a MainForm returns
      ' f.SpreadsheetCommandBarButtonItem1. Calling GetSpreadsheetCommandBarSubItem1(f) instead
      ' returns a different field.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem1
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem2(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem3(form As Object) As Object
      ' Button items 1, 2 and 3 come in order, right after sub item 1 and before sub item 2.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem3
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarSubItem2(form As Object) As Object
      ' Sub item 2 is followed by button items 4, 6 and 5, in that order.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarSubItem2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem4(form As Object) As Object
      ' Passing a MainForm never changes the form. The accessor only reads from it.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem4
    End Function

    ''' <summary>
    ''' Button item 6 is listed before 5. Each accessor returns the field with exactly the suffix in
    ''' its own name, so swapping bodies while reordering would silently hand callers the wrong
    ''' command item.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem6(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem6
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem5(form As Object) As Object
      ' Button item 5 is read here, after 6. Both accessors have the same shape, so their place in
      ' the list changes nothing at run time.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem5
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem7(form As Object) As Object
      ' Button item 7 comes before sub item 3. The next button item, 8, comes after it.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem7
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarSubItem3(form As Object) As Object
      ' Sub item 3 sits between button items 7 and 8. The sub items keep rising in number even
      ' though they are interleaved.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarSubItem3
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem8(form As Object) As Object
      ' Button item 8 is followed by 10, 11 and then 9.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem8
    End Function

    ''' <summary>
    ''' Items 10 and 11 come before 9. Keep that in mind when searching this list for an accessor by
    ''' number.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem10(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem10
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem11(form As Object) As Object
      ' Button item 11 is read before 9 here. The calls stay independent of each other, so any
      ' order of calls gives the same results.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem11
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem9(form As Object) As Object
      ' Button item 9 comes after 11. The accessors have no shared state, so calling one does not
      ' affect another.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem9
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem12(form As Object) As Object
      ' Button item 12 comes right before sub item 4. Button items 13 and 14 come after it.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem12
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarSubItem4(form As Object) As Object
      ' Sub item 4 is read with the same single cast as every other member here.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarSubItem4
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem13(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem13
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem14(form As Object) As Object
      ' Button item 14 is the last button item before check items 1 to 4.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem14
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem1(form As Object) As Object
      ' Check items 1 through 4 come next in numeric order. They are followed by the pivot styles
      ' gallery item.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem1
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem2(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem3(form As Object) As Object
      ' Check item 3 reads its own field only. Its value does not depend on check items 1, 2 or 4.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem3
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem4(form As Object) As Object
      ' Check item 4 comes right before GalleryPivotStylesItem1.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem4
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetGalleryPivotStylesItem1(form As Object) As Object
      ' The gallery item is returned as Object like every other member here. The caller has to
      ' cast it to the field's declared type before using gallery members with Option Strict On.
      Return DirectCast(form, MainForm).GalleryPivotStylesItem1
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem16(form As Object) As Object
      ' The button items resume at 16. No accessor here reads button item 15.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem16
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem17(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem17
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem18(form As Object) As Object
      ' Button items 16 to 20 come in an unbroken run, followed by sub item 5.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem18
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem19(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem19
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem20(form As Object) As Object
      ' Button item 20 is the last of that run before sub item 5.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem20
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarSubItem5(form As Object) As Object
      ' Sub item 5 is followed by button items 22, 23 and 25. This list has no accessor for button
      ' item 21 or 24.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarSubItem5
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem22(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem22
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem23(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem23
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem25(form As Object) As Object
      ' Button item 25 closes the short run after sub item 5. Sub item 6 comes next.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem25
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarSubItem6(form As Object) As Object
      ' Sub item 6 holds only button item 26 before sub item 7 begins.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarSubItem6
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem26(form As Object) As Object
      ' Button item 26 is the only button item between sub items 6 and 7.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem26
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarSubItem7(form As Object) As Object
      ' Sub item 7 is followed by button items 27 to 30 in order.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarSubItem7
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem27(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem27
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem28(form As Object) As Object
      ' Each accessor in a run like 27 to 30 is independent. Deleting one would not break the
      ' others, only the callers of the deleted one.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem28
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem29(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem29
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem30(form As Object) As Object
      ' Button item 30 comes before sub item 8.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem30
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarSubItem8(form As Object) As Object
      ' Sub item 8 is followed by button items 31 to 34.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarSubItem8
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem31(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem31
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem32(form As Object) As Object
      ' Button items 31 to 34 are read in rising order, one field per accessor.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem32
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem33(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem33
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem34(form As Object) As Object
      ' Button item 34 comes before check items 5 to 7.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem34
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem5(form As Object) As Object
      ' Check items 5, 6 and 7 come in order here, picking up after check item 4.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem5
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem6(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem6
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem7(form As Object) As Object
      ' Check item 7 is the last check item before sub item 9.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem7
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarSubItem9(form As Object) As Object
      ' Sub item 9 is followed by button items 35 and 36.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarSubItem9
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem35(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem35
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem36(form As Object) As Object
      ' Button item 36 comes before sub item 10.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem36
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarSubItem10(form As Object) As Object
      ' Sub item 10 is followed by button items 37 and 38, and then by the static item.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarSubItem10
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem37(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem37
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem38(form As Object) As Object
      ' Button item 38 is the last numbered button item before the static item and the rename
      ' item.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem38
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetBarStaticItem1(form As Object) As Object
      ' The shape is the same as for the command items: the same cast rules apply, and the caller
      ' must cast the returned object.
      Return DirectCast(form, MainForm).BarStaticItem1
    End Function

    ''' <summary>
    ''' RenameTableItem1 is reached the same way. Its accessor name differs from its neighbours, but
    ''' its body follows the same pattern.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetRenameTableItem1(form As Object) As Object
      ' Example: GetRenameTableItem1(f) returns Nothing if f is a MainForm whose RenameTableItem1
      ' field has not been assigned yet.
      Return DirectCast(form, MainForm).RenameTableItem1
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem8(form As Object) As Object
      ' Check items resume here at 8 and 9. Check item 11 follows. No accessor in this list reads
      ' check item 10.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem8
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem9(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem9
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem11(form As Object) As Object
      ' Check item 11 comes right after 9, and 12 to 14 follow in order.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem11
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem12(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem12
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem13(form As Object) As Object
      ' Check items 12 to 14 come in order before the table styles gallery item.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem13
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem14(form As Object) As Object
      ' Check item 14 is the last check item before GalleryTableStylesItem1.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem14
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetGalleryTableStylesItem1(form As Object) As Object
      ' The table styles gallery item is followed by sub item 11 and then the gallery drop-down
      ' items.
      Return DirectCast(form, MainForm).GalleryTableStylesItem1
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarSubItem11(form As Object) As Object
      ' Sub item 11 comes right before gallery drop-down items 1 to 3.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarSubItem11
    End Function

    ''' <summary>
    ''' Gallery drop-down items 1 through 12 each have their own accessor, and the sub items between
    ''' them are interleaved. Pick the accessor by its suffix, not by counting entries.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonGalleryDropDownItem1(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonGalleryDropDownItem1
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonGalleryDropDownItem2(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonGalleryDropDownItem2
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonGalleryDropDownItem3(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonGalleryDropDownItem3
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarSubItem12(form As Object) As Object
      ' Sub item 12 sits between gallery drop-down items 3 and 4.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarSubItem12
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonGalleryDropDownItem4(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonGalleryDropDownItem4
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonGalleryDropDownItem5(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonGalleryDropDownItem5
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarSubItem13(form As Object) As Object
      ' Sub item 13 is the last sub item in this list. Gallery drop-down items 6 to 12 follow it.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarSubItem13
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonGalleryDropDownItem6(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonGalleryDropDownItem6
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonGalleryDropDownItem7(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonGalleryDropDownItem7
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonGalleryDropDownItem8(form As Object) As Object
      ' Gallery drop-down items 6 to 12 come in an unbroken run. Each returns only the field that
      ' carries its own suffix.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonGalleryDropDownItem8
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonGalleryDropDownItem9(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonGalleryDropDownItem9
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonGalleryDropDownItem10(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonGalleryDropDownItem10
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonGalleryDropDownItem11(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonGalleryDropDownItem11
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonGalleryDropDownItem12(form As Object) As Object
      ' Gallery drop-down item 12 is the last of its kind here. Button items 39 to 41 follow.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonGalleryDropDownItem12
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem39(form As Object) As Object
      ' Button items 39, 40 and 41 continue the numbering from 38, after the gallery drop-down
      ' items.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem39
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem40(form As Object) As Object
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem40
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarButtonItem41(form As Object) As Object
      ' Button item 41 is the highest low-range button item read in this list. After it come the
      ' chart gallery items.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarButtonItem41
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetGalleryChartLayoutItem1(form As Object) As Object
      ' The chart layout gallery item and the chart style gallery item are returned as Object.
      ' Like every other result here, they need a cast before their members can be used with
      ' Option Strict On.
      Return DirectCast(form, MainForm).GalleryChartLayoutItem1
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetGalleryChartStyleItem1(form As Object) As Object
      ' GalleryChartStyleItem1 comes right before the final check item accessor.
      Return DirectCast(form, MainForm).GalleryChartStyleItem1
    End Function

    ''' <summary>
    ''' Check item 15 is the last accessor in this list.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Function GetSpreadsheetCommandBarCheckItem15(form As Object) As Object
      ' As in every accessor above, a form that is not a MainForm throws at the cast, and an
      ' unassigned field comes back as Nothing.
      Return DirectCast(form, MainForm).SpreadsheetCommandBarCheckItem15
    End Function

#End Region

  End Class
End Namespace
