' Exposes one named .NET property of some type as an attribute and reads and writes it through
' reflection. Create checks that the property exists and stores the type's assembly-qualified
' name. Later reads and writes resolve that type again through GetObjectType, which caches it in
' o_type. GetPropertyValue and SetPropertyValue decide how to call indexed properties: with no
' index, with the active view as the index, or with the stored Arguments. A Category's
' subcategory-name attribute is a special case: setting it renames the matching element in the
' active document.
Imports DB = Autodesk.Revit.DB

Namespace Wellalor.RevitAddin.Tables.Data
	Public Class ClassProperty
		Inherits ObjectAttribute

		Public Overloads Property FullTypeName As String

		Public Property PropertyType() As String

		Public Property Arguments() As List(Of Object)

		''' <summary>
		''' Throws when the type has no public property with this name. Text keeps its base value
		''' when text is Nothing. Readonly depends only on whether the property has a setter.
		''' </summary>
		Public Overloads Shared Function Create(type As Type, name As String, Optional text As String = Nothing, Optional isFeature As Boolean = False, Optional source As AttributeSource = AttributeSource.Element, Optional parent As ObjectAttribute = Nothing) As ClassProperty
			Dim pi As Reflection.PropertyInfo = type.GetProperty(name)

			If pi IsNot Nothing AndAlso pi.MemberType = Reflection.MemberTypes.Property Then
				Dim attr As ClassProperty = New ClassProperty()

				attr.Name = pi.Name
				If text IsNot Nothing Then
					attr.Text = text
				End If
				attr.FullTypeName = type.AssemblyQualifiedName
				attr.PropertyType = pi.PropertyType.Name
				attr.Source = source
				attr.Readonly = Not pi.CanWrite
				attr.Parent = parent
				attr.IsFeature = isFeature
				attr.FilterTag = attr.FilterTag Or AttributeFilterTag.IsFeature

				Return attr
			Else
				Throw New Exceptions.InvalidArgumentException(String.Format(My.Resources.Strings.ClassProperty_PropertyXNotFound, name, type.Name))
			End If
		End Function

		''' <summary>
		''' Looks up the property on the type stored at creation, not on obj's runtime type. It
		''' throws if the property is missing or has no getter.
		''' </summary>
		Protected Overrides Function InternGetValue(obj As Object) As Object
			Dim pi As Reflection.PropertyInfo = GetObjectType().GetProperty(Name)

			If pi IsNot Nothing AndAlso pi.MemberType = Reflection.MemberTypes.Property Then
				If pi.CanRead Then
					Return GetPropertyValue(pi, obj)
				Else
					Throw New Exceptions.InvalidArgumentException(String.Format("Attribute ""{0}"" does not have an access method", Name))
				End If
			End If

			Throw New Exceptions.InvalidArgumentException(String.Format(My.Resources.Strings.ClassProperty_PropertyXNotFound, Name, obj.GetType().Name))
		End Function

		Protected Overrides Function InternSetValue(obj As Object, value As Object) As Boolean
			Dim g As DB.Category = TryCast(obj, DB.Category)

			If g IsNot Nothing Then
				' Renames the document element behind the category and returns True only when the
				' name actually changed. Categories whose id is zero or negative are never
				' renamed.
				If Source = AttributeSource.Element AndAlso Name = My.Resources.Strings.ClassProperty_SubCategory Then
					If g.Id.IntegerValue <= 0 Then
						Return False
					End If

					Dim e As DB.Element = TryCast(Utils.MyRegistry.ActiveUIDocument.Document.GetElement(g.Id), DB.Element)

					If e IsNot Nothing Then
						If Not e.Name.Equals(value) Then
							e.Name = CStr(value)
							Return True
						Else
							Return False
						End If
					Else
						Return False
					End If
				End If
			End If

			' Returns False when the attribute is read-only, the property has no setter, or the
			' current value already equals value. It returns True only when SetPropertyValue
			' succeeds.
			If Not [ReadOnly] Then
				Dim pi As Reflection.PropertyInfo = GetObjectType().GetProperty(Name)


				If pi Is Nothing OrElse Not pi.MemberType = Reflection.MemberTypes.Property Then
					Throw New Exceptions.InvalidArgumentException(String.Format("Attribute ""{0}"" is not a property of type ""{1}""", Name, obj.GetType().Name))
				End If

				If pi.CanWrite Then
					If Not Equals(GetPropertyValue(pi, obj), value) Then
						Return SetPropertyValue(pi, obj, value)
					Else
						Return False
					End If
				Else
					Return False
				End If
			Else
				Return False
			End If

		End Function

		Public Overrides Function ToString() As String
			' Adds the short property type name to the base description.
			Dim text As String = MyBase.ToString()

			text &= " " & My.Resources.Strings.ClassProperty_PropertyType & PropertyType

			Return text
		End Function

		''' <summary>
		''' Cache for the resolved declaring type, filled on first use.
		''' </summary>
		Private o_type As Type

		''' <summary>
		''' Type.GetType is called with throwOnError, and any load failure is rethrown as
		''' InvalidDataException. After the type is cached, later changes to FullTypeName are
		''' ignored.
		''' </summary>
		Private Function GetObjectType() As Type
			If o_type Is Nothing Then
				Try
					o_type = Type.GetType(FullTypeName, True)
				Catch ex As Exception
					Throw New Exceptions.InvalidDataException(String.Format(My.Resources.Strings.ClassProperty_NOTransformer, Me.FullTypeName))
				End Try
			End If

			Return o_type
		End Function

		''' <summary>
		''' The getter's parameter count picks the call. Zero parameters means a plain GetValue. One
		''' View parameter means the active view is passed as the index. Otherwise Arguments must
		''' match exactly, so a two-parameter getter needs two Arguments. Exceptions raised by the
		''' getter become Nothing, while a count mismatch throws.
		''' </summary>
		Private Function GetPropertyValue(pi As Reflection.PropertyInfo, c As Object) As Object
			Dim rv As Object
			Dim a_params As Reflection.ParameterInfo() = pi.GetMethod.GetParameters()

			If a_params.Count = 0 Then
				Try
					rv = pi.GetValue(c)
				Catch ex As Exception
					rv = Nothing
				End Try
			ElseIf a_params.Count = 1 AndAlso a_params.First.ParameterType = GetType(DB.View) Then
				Try
					rv = pi.GetValue(c, New List(Of Object) From {Utils.MyRegistry.ActiveUIDocument.ActiveView}.ToArray())
				Catch ex As Exception
					rv = Nothing
				End Try

			ElseIf Arguments IsNot Nothing AndAlso Arguments.Count = a_params.Count Then
				Try
					rv = pi.GetValue(c, Arguments.ToArray())
				Catch ex As Exception
					rv = Nothing
				End Try
			Else
				Throw New Exceptions.InvalidArgumentException(String.Format(My.Resources.Strings.ClassProperty_InvalidArguments, Name))
			End If

			Return rv
		End Function

		''' <summary>
		''' The setter's parameters include the value itself, so each count is one higher than for
		''' the getter. A count of 1 means no index. A count of 2 with a View first uses the active
		''' view. Otherwise Arguments must number the parameter count minus 1. Any exception returns
		''' False.
		''' </summary>
		Private Function SetPropertyValue(pi As Reflection.PropertyInfo, c As Object, v As Object) As Boolean

			Try
				Dim a_params As Reflection.ParameterInfo() = pi.SetMethod.GetParameters()

				If a_params.Count = 1 Then
					pi.SetValue(c, v)
				ElseIf a_params.Count = 2 AndAlso a_params.First.ParameterType = GetType(DB.View) Then
					pi.SetValue(c, v, New List(Of Object) From {Utils.MyRegistry.ActiveUIDocument.ActiveView}.ToArray())
				ElseIf Arguments IsNot Nothing AndAlso Arguments.Count = a_params.Count - 1 Then
					Try
						pi.SetValue(c, v, Arguments.ToArray())
					Catch ex As Exception
						Return False
					End Try
				Else
					Return False
				End If

			Catch ex As Exception
				Return False
			End Try

			Return True

		End Function

		''' <summary>
		''' Returns the full Type of the property, whereas PropertyType stores only its short name.
		''' </summary>
		Public Overrides Function GetAttributeType() As Type
			Dim pi As Reflection.PropertyInfo = GetObjectType.GetProperty(Name)

			Return pi.PropertyType
		End Function

	End Class
End Namespace
