Option Strict On
Option Explicit On
Namespace Autodesk.RevitAddIns

    ''' <summary>
    ''' Revit Addin Application class define.
    ''' </summary>
    Public Class RevitAddInApplication
        Inherits RevitAddInItem

        Private m_Name As String

        ''' <summary>
        ''' AddIn Application Name
        ''' </summary>
        ''' <remarks>this corresponding the Name in .addin file</remarks>
        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = value
            End Set
        End Property

        ''' <summary>
        ''' Falls back to FullClassName when Name is null or empty, so an unnamed application is
        ''' still identified by its class.
        ''' </summary>
        Friend Overrides ReadOnly Property AddInName As String
            Get
                If String.IsNullOrEmpty(m_Name) Then
                    Return FullClassName
                Else
                    Return m_Name
                End If
            End Get
        End Property

        ''' <summary>
        ''' Only code in this assembly can create instances.
        ''' </summary>
        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Creates an application entry with its name, assembly path, id, class and vendor.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal assembly As String, ByVal addInId As Guid, ByVal fullClassName As String, ByVal vendorId As String)
            MyBase.New(assembly, addInId, fullClassName, vendorId)
            m_Name = name
        End Sub

    End Class
End Namespace
