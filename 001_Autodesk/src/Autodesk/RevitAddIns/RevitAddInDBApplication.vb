Option Strict On
Option Explicit On
Namespace Autodesk.RevitAddIns

    ''' <summary>
    ''' Revit Addin DBApplication class define.
    ''' </summary>
    Public Class RevitAddInDBApplication
        Inherits RevitAddInItem

        Private m_Name As String

        ''' <summary>
        ''' The name of the DBApplication.
        ''' </summary>
        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = value
            End Set
        End Property

        ''' <summary>
        ''' Control the Addin running in Revit worker process.
        ''' </summary>
        Public Property LoadInRevitWorker As Boolean

        ''' <summary>
        ''' The test is the reverse of the other item types but gives the same result: Name when
        ''' set, otherwise FullClassName.
        ''' </summary>
        Friend Overrides ReadOnly Property AddInName As String
            Get
                If Not String.IsNullOrEmpty(m_Name) Then
                    Return m_Name
                Else
                    Return FullClassName
                End If
            End Get
        End Property

        ''' <summary>
        ''' Instances can only be created inside this assembly.
        ''' </summary>
        Friend Sub New()
        End Sub


    End Class
End Namespace
