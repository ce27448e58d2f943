' Defines a read-only table attribute whose value comes from a spreadsheet formula rather than
' from the bound object. Create builds one from a name and formula text. GetFormula turns that
' text into a formula for one worksheet row: it replaces each column's bracketed token, built by
' GetTokenFromAttribute from the column's display text, with the A1 reference of that column's
' cell in the row. ReturnType sets the .NET type that GetAttributeType reports, and equality also
' compares the formula text.
Namespace Wellalor.RevitAddin.Tables.Data
    Public Class CalculationAttribute
        Inherits ObjectAttribute

        Public Const OpenTag As String = "["
        Public Const CloseTag As String = "]"
        Public Const TextConnector As String = " & "

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property ReturnType As CalculationReturnType

        Public Shared Function Create(ByVal name As String, ByVal evalFunc As String,
                                      Optional ByVal source As AttributeSource = AttributeSource.Element) As CalculationAttribute
            Dim attr As CalculationAttribute
            ' Both the name and the formula text must be non-empty, or the call throws. The source
            ' defaults to Element.
            If String.IsNullOrEmpty(name) Or String.IsNullOrEmpty(evalFunc) Then
                Throw New ArgumentNullException()
            End If

            attr = New CalculationAttribute
            ' Marked read-only because values come from the formula; InternSetValue also refuses
            ' writes by returning False.
            attr.Readonly = True
            attr.CalcFunction = evalFunc
            attr.Name = name
            attr.Source = source

            Return attr
        End Function

        ''' <summary>
        ''' Always Nothing, since the spreadsheet computes the value, not the object.
        ''' </summary>
        Protected Overrides Function InternGetValue(obj As Object) As Object
            Return Nothing
        End Function

        Protected Overrides Function InternSetValue(obj As Object, value As Object) As Boolean
            Return False
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim attr As CalculationAttribute
            Dim result As Boolean = False
            ' The formula text is compared only after the base comparison succeeds, so attributes
            ' that match there but hold different formulas are unequal.
            If MyBase.Equals(obj) Then
                attr = DirectCast(obj, CalculationAttribute)
                If Me.CalcFunction = attr.CalcFunction Then
                    result = True
                End If
            End If
            Return result
        End Function

        Public Overrides Function GetAttributeType() As Type
            Dim atype As Type = Nothing
            ' Number maps to Decimal, Percentage to Double and Text to String; any other enum
            ' value throws.
            Select Case ReturnType
                Case CalculationReturnType.Number
                    atype = GetType(Decimal)
                Case CalculationReturnType.Percentage
                    atype = GetType(Double)
                Case CalculationReturnType.Text
                    atype = GetType(String)
                Case Else
                    Throw New NotImplementedException(String.Format("Unkown enum {0}", Me.ReturnType.ToString()))
            End Select

            Return atype
        End Function

        ''' <summary>
        ''' For example, with a formula "[Width] * [Height]" where Width's cell in the row is B4 and
        ''' Height's is C4, the result is "B4 * C4".
        ''' </summary>
        Public Shared Function GetFormula(ByVal objAttr As ObjectAttribute, ByVal rowindex As Integer, ByVal collist As List(Of TableColumn)) As String
            Dim newdata As String
            Dim token As String
            Dim item As TableColumn

            If objAttr Is Nothing Then Throw New ArgumentNullException("objAttr")
            If String.IsNullOrEmpty(objAttr.CalcFunction) Then Throw New Exceptions.InvalidArgumentException("CalcFunction")

            ' String.Clone returns the same immutable instance; Replace below creates new strings,
            ' so the attribute's stored formula is left unchanged.
            newdata = CStr(objAttr.CalcFunction.Clone())

            ' Columns bound to this attribute, key columns and hidden columns are skipped, so
            ' their tokens stay in the result as literal text. Replace is ordinal and
            ' case-sensitive.
            For Each item In collist
                If item.BoundAttribute Is objAttr Then Continue For
                If item.IsKey Then Continue For
                If Not item.Visible Then Continue For
                token = GetTokenFromAttribute(item.BoundAttribute)
                newdata = newdata.Replace(token, item.Worksheet.Item(rowindex, item.GetColumnIndex()).GetReferenceA1())
            Next

            Return newdata
        End Function

        Public Shared Function GetTokenFromAttribute(ByVal attr As ObjectAttribute) As String
            ' The token is the display text inside square brackets, the same characters as OpenTag
            ' and CloseTag.
            Return String.Format("[{0}]", attr.DisplayText)
        End Function

        Private Function UpdateFunctionWithValue(ByVal attrtoken As Object) As Object
            Return Nothing
        End Function

    End Class


End Namespace
