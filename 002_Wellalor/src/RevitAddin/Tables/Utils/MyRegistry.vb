' Holds add-in-wide shared state: the active document, its current selection, the model's bound
' project and shared parameters, its phase filters, and per-category attribute dictionaries.
' Initialize must run before GetLicenseManager, which reads ActiveUIDocument and fails while it is
' Nothing. Each Initialize call replaces the parameter lists, selection and phase filters and
' empties both attribute dictionaries. The license validator and the display-unit map are built on
' first access and reused afterwards.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Licensing
Imports System.Collections.Generic
Imports System.Linq


Namespace Wellalor.RevitAddin.Tables.Utils
Public NotInheritable Class MyRegistry
    ''' <summary>Project ParameterElements in model</summary>
    Public Shared ProjectParameterElements As List(Of ParameterElement)

    ''' <summary>Shared ParameterElements in model</summary>
    Public Shared SharedParameterElements As List(Of SharedParameterElement)

    ''' <summary>Attributes compatible with a certain category</summary>
    Public Shared AvailableAttributePerCategory As New Dictionary(Of BuiltInCategory, List(Of ObjectAttribute))

    ''' <summary>Type attributes compatible with a certain category</summary>
    Public Shared AvailableTypeAttributePerCategory As New Dictionary(Of BuiltInCategory, List(Of ObjectAttribute))

    ''' <summary>API access point.</summary>
    Public Shared ActiveUIDocument As UIDocument

    ''' <summary>Selected ElementIds in current active view</summary>
    Public Shared SelectedElmenetIds As ICollection(Of ElementId)

    Public Shared NullTextDict As New Dictionary(Of Integer, String)

    Public Shared CheckUpdateOnStartup As Boolean = True

    ''' <summary>
    ''' All Phase Filters available in project
    ''' </summary>
    Public Shared PhaseFilters As New List(Of PhaseFilter)

    Public Shared ShowTrialExpirationWarning As Boolean = True

    ' Create the singleton.
    Private Shared m_LicenseValidator As LicenseValidator
    ''' <summary>
    ''' Filled lazily by MapDutToUt on first read and never rebuilt.
    ''' </summary>
    Private Shared m_mapDutToUt As Dictionary(Of DisplayUnitType, List(Of UnitType))
    ''' <summary> Return the singleton instance, create only on request. </summary>
    Public Shared Function GetLicenseManager() As LicenseValidator
        ' The validator is created once, but the three custom data fields are overwritten on every
        ' call, so they always describe the currently active document's application.
        If (m_LicenseValidator Is Nothing) Then
            m_LicenseValidator = New LicenseValidator()
        End If
        ' Get additional data
        m_LicenseValidator.CustomData1 = My.Application.Info.Version.ToString()
        m_LicenseValidator.CustomData2 = ActiveUIDocument.Document.Application.VersionName
        m_LicenseValidator.CustomData3 = ActiveUIDocument.Document.Application.Language.ToString()
        Return m_LicenseValidator
    End Function

    ''' <summary>
    ''' Inverts UnitUtils.GetValidDisplayUnits: each display unit maps to every unit type that
    ''' accepts it. If one display unit is valid for two unit types, its list holds both, in enum
    ''' order.
    ''' </summary>
    Public Shared ReadOnly Property MapDutToUt As Dictionary(Of DisplayUnitType, List(Of UnitType))
        Get
            If m_mapDutToUt Is Nothing Then
                m_mapDutToUt = New Dictionary(Of DisplayUnitType, List(Of UnitType))
                For Each ut As UnitType In [Enum].GetValues(GetType(UnitType))
                    ' The undefined and custom unit types are skipped, so their display units are
                    ' not added from them.
                    If ut = UnitType.UT_Undefined Or ut = UnitType.UT_Custom Then
                    Else
                        For Each dut As DisplayUnitType In UnitUtils.GetValidDisplayUnits(ut)
                            If Not m_mapDutToUt.ContainsKey(dut) Then
                                m_mapDutToUt.Add(dut, New List(Of UnitType))
                            End If
                            m_mapDutToUt(dut).Add(ut)
                        Next
                    End If
                Next
            End If
            Return m_mapDutToUt
        End Get
    End Property

    Public Shared Sub Initialize(uidoc As UIDocument)
        ActiveUIDocument = uidoc

        'store currently selected ElementIds in current active view
        SelectedElmenetIds = uidoc.Selection.GetElementIds

        'get project parameters
        Using fec As New FilteredElementCollector(uidoc.Document)
            ' Only elements whose definition is bound in ParameterBindings are kept, so unbound
            ' parameter definitions are excluded. The query is deferred and is enumerated
            ' separately by each of the next two lines.
            Dim paramElements = fec.OfClass(GetType(ParameterElement)) _
               .ToElements.Cast(Of ParameterElement) _
               .Where(Function(it) uidoc.Document.ParameterBindings.Contains(it.GetDefinition))
            ' Compares exact runtime types rather than using TypeOf. A SharedParameterElement also
            ' is a ParameterElement, so this keeps it out of the project list.
            ProjectParameterElements = paramElements.Where(Function(it) it.GetType Is GetType(ParameterElement)).ToList
            SharedParameterElements = paramElements.Where(Function(it) it.GetType Is GetType(SharedParameterElement)) _
               .Cast(Of SharedParameterElement).ToList
        End Using

        ' Disposed in the Finally block so the collector is released even if the query throws.
        Dim fec2 As New FilteredElementCollector(uidoc.Document)

        'get all phase filters
        Try
            PhaseFilters = (From phaseFilter As PhaseFilter In (fec2.OfClass(GetType(PhaseFilter)).ToElements) Select phaseFilter).ToList
        Finally
            If fec2 IsNot Nothing Then
                fec2.Dispose()
            End If
        End Try

        ' Emptied so that attributes gathered for a previously initialized document do not carry
        ' over.
        AvailableAttributePerCategory.Clear()

        AvailableTypeAttributePerCategory.Clear()
    End Sub

End Class
End Namespace
