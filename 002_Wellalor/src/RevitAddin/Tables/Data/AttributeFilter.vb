' Represents one filter condition that tests an attribute value read from an object against a
' check value, with an option to invert the outcome. Create checks the attribute, the filter type
' and the value's runtime type before building an instance. Filter reads the value through
' ObjAttribute and applies a string, equality or numeric comparison. The IDataErrorInfo indexer
' validates the attribute and check value during data-bound editing. When the check value's text
' parses as the attribute's Integer, Double or Boolean type, the indexer stores the parsed value
' back into CheckValue.
Option Strict On
Imports System.ComponentModel
Imports Wellalor.RevitAddin.Tables.Exceptions

Namespace Wellalor.RevitAddin.Tables.Data
    Public Class AttributeFilter
        Implements IDataErrorInfo, ICloneable

#Region "Member variables & properties"
        ''' <summary>
        ''' Message returned by the indexer when no attribute is chosen.
        ''' </summary>
        Private _IDataError_Error As String = StringTable.AttributeErrorMsg
        ''' <summary>
        ''' Both this field and the next hold the type-mismatch message. This one is returned when
        ''' parsing fails, and the next when CheckValue is Nothing.
        ''' </summary>
        Private _IDataError_Item_ColumnName As String = StringTable.AttributeTypeMismatchErrorMsg
        Private _IDataError_Item_Value As String = StringTable.AttributeTypeMismatchErrorMsg

        ''' <summary>
        ''' Name strings of the four public properties, for code that refers to them by name.
        ''' </summary>
        Public Const PropertyNameFilterAttribute As String = "ObjAttribute"
        Public Const PropertyNameFilterType As String = "FilterType"
        Public Const PropertyNameCheckValue As String = "CheckValue"
        Public Const PropertyNameInverted As String = "Inverted"

        Public Property ObjAttribute As ObjectAttribute
        Public Property FilterType As AttributeFilterType
        Private _checkValue As Object
        Public Property CheckValue As Object
            Get
                Return _checkValue
            End Get
            Set(ByVal value As Object)
                _checkValue = value
            End Set
        End Property

        Public Property Inverted As Boolean
#End Region

#Region "Construction/Destruction"
        ''' <summary>
        ''' Instances built here start with Inverted False. Any type other than HasAttribute needs a
        ''' non-null value whose runtime type is exactly the attribute type, with no widening. For
        ''' example, Integer 5 given for a Double attribute throws the mismatch exception.
        ''' </summary>
        Public Shared Function Create(ByVal objAttr As ObjectAttribute, ByVal type As AttributeFilterType, ByVal value As Object) As AttributeFilter
            If objAttr Is Nothing Then
                Throw New InvalidArgumentException(StringTable.AttributeErrorMsg)
            End If

            If type = AttributeFilterType.Invalid Then
                Throw New InvalidArgumentException(StringTable.FilterTypeMissingErrorMsg)
            End If

            If type <> AttributeFilterType.HasAttribute Then
                If value Is Nothing OrElse value.GetType() IsNot objAttr.GetAttributeType() Then
                    Throw New InvalidArgumentException(StringTable.AttributeTypeMismatchErrorMsg)
                End If
            End If

            Dim filter As New AttributeFilter()
            filter.ObjAttribute = objAttr
            filter.FilterType = type
            filter.CheckValue = value
            Return filter
        End Function
#End Region

#Region "Filter methods"
        ''' <summary>
        ''' Returns True when obj passes the condition. ObjAttribute must be set before calling. A
        ''' Nothing attribute value returns Inverted directly, so a missing value fails a normal
        ''' filter and passes an inverted one.
        ''' </summary>
        Public Function Filter(ByVal obj As Object) As Boolean
            Dim attributeValue As Object

            attributeValue = Me.ObjAttribute.GetValue(obj)
            If attributeValue Is Nothing Then
                ' The comparison is skipped for missing values, so only the Inverted flag decides
                ' the outcome here.
                Return Me.Inverted
            End If

            Dim result As Boolean
            Select Case Me.FilterType
                Case AttributeFilterType.HasAttribute
                    ' We only filter for existance or missing of the attribute, so DataTable should handle everything.
                    result = True

                Case AttributeFilterType.BeginsWith, AttributeFilterType.Contains, AttributeFilterType.EndsWith
                    ' Both operands must be strings. "And" evaluates both TypeOf tests, but
                    ' neither test has side effects.
                    If Not (TypeOf attributeValue Is String And TypeOf CheckValue Is String) Then
                        Throw New Exceptions.InvalidOperationException(String.Format(StringTable.ComparingIncompatibleTypesErrorMsg, Me.FilterType.ToString()))
                    End If

                    ' The string checks are case-sensitive. For example, "Wall-01" passes
                    ' BeginsWith "Wall" but fails BeginsWith "wall".
                    Dim attributeText As String = CStr(attributeValue)

                    Dim value As String
                    value = CStr(Me.CheckValue)

                    Select Case Me.FilterType
                        Case AttributeFilterType.BeginsWith
                            result = attributeText.StartsWith(value)
                        Case AttributeFilterType.Contains
                            result = attributeText.Contains(value)
                        Case AttributeFilterType.EndsWith
                            result = attributeText.EndsWith(value)
                    End Select

                Case AttributeFilterType.Equal
                    'check for equality
                    result = attributeValue.Equals(Me.CheckValue)
                ' Both sides are widened to Double before comparing. For example, attribute 7
                ' against check 5 gives True for GreaterOrEqual, and False once Inverted is set.
                Case AttributeFilterType.Greater, AttributeFilterType.GreaterOrEqual, AttributeFilterType.Less, AttributeFilterType.LessOrEqual
                    Dim retVal As Double
                    Dim checkVal As Double
                    Try
                        retVal = Convert.ToDouble(attributeValue)
                        checkVal = Convert.ToDouble(Me.CheckValue)
                    Catch ex As Exception
                        ' Conversion failures, such as non-numeric text, are rethrown as the
                        ' add-in's exception with the original attached.
                        Throw New Exceptions.InvalidOperationException(String.Format(StringTable.InvalidFilterTypeForNumericValueErrorMsg, Me.FilterType.ToString()), ex)
                    End Try

                    Select Case Me.FilterType
                        Case AttributeFilterType.GreaterOrEqual
                            result = retVal >= checkVal
                        Case AttributeFilterType.Less
                            result = retVal < checkVal
                        Case AttributeFilterType.Greater
                            result = retVal > checkVal
                        Case AttributeFilterType.LessOrEqual
                            result = retVal <= checkVal
                    End Select
            End Select

            ' Inversion is applied after every comparison branch, so it also flips HasAttribute's
            ' True.
            If Me.Inverted Then
                result = Not result
            End If

            Return result
        End Function
#End Region

#Region "IDataErrorInfo Members"

        ''' <summary>
        ''' Returns an empty string; all error reporting is done per property through Item.
        ''' </summary>
        Public ReadOnly Property [Error]() As String Implements IDataErrorInfo.Error
            Get
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Only "ObjAttribute" and "CheckValue" are validated; any other name yields an empty
        ''' string. The getter has a side effect: valid text in CheckValue is replaced by its parsed
        ''' typed value. For example, "12" on an Integer attribute becomes Integer 12, which then
        ''' satisfies Equal's type-sensitive comparison.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Const filterAttributeColumnName As String = "ObjAttribute"
                Const checkValueColumnName As String = "CheckValue"

                Dim result As String = String.Empty
                If columnName = filterAttributeColumnName Then
                    result = If(Me.ObjAttribute Is Nothing, Me._IDataError_Error, String.Empty)
                ElseIf columnName = checkValueColumnName Then
                    ' HasAttribute ignores the check value, so it is never validated for that
                    ' type.
                    If Me.FilterType <> AttributeFilterType.HasAttribute Then
                        If Me.ObjAttribute Is Nothing Then
                            ' Without an attribute there is no target type, so no check-value
                            ' error is reported; the ObjAttribute column reports that error
                            ' instead.
                            Return result
                        End If

                        Dim valueType As Type = Me.CheckValue?.GetType()
                        If valueType Is Nothing Then
                            result = Me._IDataError_Item_Value
                        Else
                            'Check for valid values
                            Dim attrType As Type = Me.ObjAttribute.GetAttributeType()
                            If attrType Is GetType(Integer) Then
                                Dim xint As Integer = 0
                                ' Parsing goes through ToString, so a value already converted
                                ' still parses on later validations. Text such as "12.5" fails for
                                ' an Integer attribute.
                                If Not Integer.TryParse(Me.CheckValue.ToString(), xint) Then
                                    result = Me._IDataError_Item_ColumnName
                                Else
                                    result = String.Empty
                                End If

                                'Still valid? set value back into check value
                                If String.IsNullOrEmpty(result) Then
                                    Me.CheckValue = xint
                                End If
                            ElseIf attrType Is GetType(Double) Then
                                Dim xDbl As Double = 0
                                If Not Double.TryParse(Me.CheckValue.ToString(), xDbl) Then
                                    result = Me._IDataError_Item_ColumnName
                                Else
                                    result = String.Empty
                                End If

                                If String.IsNullOrEmpty(result) Then
                                    Me.CheckValue = xDbl
                                End If
                            ElseIf attrType Is GetType(Boolean) Then
                                Dim xBool As Boolean = False
                                ' Boolean.TryParse accepts only "True" or "False", in any letter
                                ' case and with surrounding spaces. Text such as "1" or "yes" is
                                ' reported as a mismatch.
                                If Not Boolean.TryParse(Me.CheckValue.ToString(), xBool) Then
                                    result = Me._IDataError_Item_ColumnName
                                Else
                                    result = String.Empty
                                End If

                                If String.IsNullOrEmpty(result) Then
                                    Me.CheckValue = xBool
                                End If
                            End If
                        End If
                    End If
                End If

                Return result
            End Get
        End Property

#End Region

#Region "ICloneable Members"

        ''' <summary>
        ''' Copies the four property values into a fresh instance. It does not run Create's
        ''' validation, so it also copies filters that Create would reject.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim val As New AttributeFilter()

            val.ObjAttribute = Me.ObjAttribute
            val.FilterType = Me.FilterType
            val.CheckValue = Me.CheckValue
            val.Inverted = Me.Inverted

            Return val
        End Function

#End Region
    End Class
End Namespace
