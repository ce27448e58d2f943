Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.Spreadsheet

Namespace Wellalor.RevitAddin.Tables.Dialogs
    Partial Public Class TableEditDialog
        Inherits XtraForm

        Private YRm6AuEBDe As String = ""
        Private DQp6zU61C8 As String = ""
        Private kkBx39IRwv As String = ""
        Private I23xWQGUim As String = ""
        Private TrdxLn1BQv As String = ""
        Private QXNxig2jeY As String = ""
        Private M11xjOcW0I As String = ""
        Private fW3xq8AP0m As String = ""
        Private DJ3xM3hdd0 As String = ""
        Private Mgjx2Cs5NZ As String = ""
        Private E5yxdS0njm As String = ""
        Private geVxNBTRGK As Data.Table
        Private e5mxG9mTYe As Data.TableColumnCollection
        Private OKHx7a0FIQ As SortedBindingList(Of Data.TableColumn)
        Private XSxxIFnDMH As ElementCollection
        Private DEHxT14Z5o As IWorkbook
        Private SuMxt56UKB As StyleCollection
        Private GGlxV20tuk As SortedBindingList(Of ObjectAttribute)
        Private zmqxDCm9uv As SortedBindingList(Of ObjectAttribute)
        Private QvdxuxHoXd As SortedBindingList(Of ObjectAttribute)
        Private M1fx4F2nZQ As New List(Of u8c84Ph8NwE92501JZ)
        Private vQVx9GPL0h As Boolean
        Private wtRxCOrtYD As SortedBindingList(Of AttributeFilter)
        Private hZbxRmh7cG As SortedBindingList(Of SortGroupColumn)
        Private dqwxgVakAj As Boolean = False
        Private hUZxfvyNr1 As GridLookUpEdit() = Nothing

        ''' <summary>
        ''' Constructor
        ''' </summary>
        Public Sub New(ByVal t As Data.Table, Optional ByVal wb As IWorkbook = Nothing)
            xkGQuOsyQo()
            vQVx9GPL0h = t.DefinedName IsNot Nothing
            geVxNBTRGK = t
            XSxxIFnDMH = TryCast(geVxNBTRGK.Elements, ElementCollection)
            ' wb is used only when the table has no defined name. Otherwise the workbook of the
            ' table's own worksheet is used.
            DEHxT14Z5o = If(t.DefinedName Is Nothing, wb, t.Worksheet.Workbook)
            SuMxt56UKB = DEHxT14Z5o.Styles
            Try
                wtRxCOrtYD = New SortedBindingList(Of AttributeFilter)(New List(Of AttributeFilter))
                For Each af As Data.AttributeFilter In geVxNBTRGK.Datasource.AttributeFilters
                    wtRxCOrtYD.Add(DirectCast(af.Clone(), Data.AttributeFilter))
                Next
                zmqxDCm9uv = New SortedBindingList(Of ObjectAttribute)(geVxNBTRGK.Datasource.GetAvailableAttributes().OrderBy(Function(oa) oa.Key))
                ' Built before the chosen attributes are removed from zmqxDCm9uv further down.
                GGlxV20tuk = New SortedBindingList(Of ObjectAttribute)(zmqxDCm9uv)
                e5mxG9mTYe = geVxNBTRGK.Columns.Clone()
                QvdxuxHoXd = New SortedBindingList(Of ObjectAttribute)((From a In e5mxG9mTYe Where TypeOf a Is Data.AttributeColumn Select DirectCast(a, Data.StaticColumn).Attribute).ToList())
                ' One source entry for each distinct Source, taken from the first attribute in
                ' that group.
                For Each oa As ObjectAttribute In (From a In zmqxDCm9uv Group By a.Source Into Grouped = Group Select Grouped.First())
                    M1fx4F2nZQ.Add(New u8c84Ph8NwE92501JZ(oa.Source.ToString(), oa.Source, aP4ZdJvp5CkoGFrr9x.Source))
                Next
                ' Counts SystemDoc attributes whose second taxonomy element is
                ' SystemInfoNameString, in both the available and the chosen list. Any match adds
                ' a Document source entry.
                Dim nmbrDocAttribsInListWithCats = zmqxDCm9uv.Where(Function(oa) oa.Source = AttributeSource.SystemDoc AndAlso oa.NameToTaxonomyPath(1) = ObjectAttribute.SystemInfoNameString).Count() + QvdxuxHoXd.Where(Function(oa) oa.Source = AttributeSource.SystemDoc AndAlso oa.NameToTaxonomyPath(1) = ObjectAttribute.SystemInfoNameString).Count()
                If nmbrDocAttribsInListWithCats > 0 Then
                    ' Inserted before the entry below, which also goes to index 0, so the final
                    ' order is the All entry first, then the Document entry.
                    M1fx4F2nZQ.Insert(0, New u8c84Ph8NwE92501JZ(DQp6zU61C8, AttributeSource.Element, aP4ZdJvp5CkoGFrr9x.Document))
                End If

                M1fx4F2nZQ.Insert(0, New u8c84Ph8NwE92501JZ(YRm6AuEBDe, AttributeSource.Element, aP4ZdJvp5CkoGFrr9x.All))

                ' Required attributes always end up in the chosen list, and never twice.
                For Each oa In zmqxDCm9uv
                    If oa.IsRequired Then
                        If Not QvdxuxHoXd.Contains(oa) Then
                            QvdxuxHoXd.Add(oa)
                        End If
                    End If
                Next

                ' Removes chosen attributes from the available list, so an attribute never shows
                ' in both.
                For Each oa As ObjectAttribute In QvdxuxHoXd
                    zmqxDCm9uv.Remove(oa)
                Next

                hZbxRmh7cG = New SortedBindingList(Of SortGroupColumn)(New List(Of SortGroupColumn))
                For Each sgc As SortGroupColumn In geVxNBTRGK.SortGroupColumns
                    hZbxRmh7cG.Add(DirectCast(sgc.Clone(), SortGroupColumn))
                Next

                ' Only tables without a defined name get their chosen attributes reordered by the
                ' first taxonomy element.
                If Not vQVx9GPL0h Then
                    QvdxuxHoXd = New SortedBindingList(Of ObjectAttribute)(QvdxuxHoXd.OrderBy(Function(oa) oa.NameToTaxonomyPath()(0)))
                End If
                Try
                    OKHx7a0FIQ = New SortedBindingList(Of Data.TableColumn)((From a In e5mxG9mTYe Where TypeOf a Is LayoutColumn))
                Catch ex As Exception
                    ' If building the layout column list fails, the dialog starts with an empty
                    ' list.
                    OKHx7a0FIQ = New SortedBindingList(Of Data.TableColumn)(New List(Of Data.TableColumn)())
                End Try

            Catch ex As Exception

            End Try
        End Sub

    End Class


End Namespace
