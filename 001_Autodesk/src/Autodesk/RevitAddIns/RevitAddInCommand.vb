Option Strict On
Option Explicit On
Namespace Autodesk.RevitAddIns
    ''' <summary>
    ''' External command parameter class.
    ''' </summary>
    Public Class RevitAddInCommand
        Inherits RevitAddInItem
        ''' <summary>
        ''' AddIn Command name
        ''' </summary>
        Public Property Text As String
            Get
                Return m_Text
            End Get
            Set(value As String)
                m_Text = value
            End Set
        End Property

        ''' <summary>
        ''' Represents the command description
        ''' </summary>
        Public Property Description As String

        ''' <summary>
        ''' Large Image icon
        ''' </summary>
        Public Property LargeImage As String

        ''' <summary>
        ''' Represents the description of the command
        ''' </summary>
        Public Property LongDescription As String

        ''' <summary>
        ''' Control tooltip image.
        ''' </summary>
        Public Property TooltipImage As String

        ''' <summary>
        ''' Control visibility mode.
        ''' </summary>
        Public Property VisibilityMode As VisibilityMode

        ''' <summary>
        ''' Control discipline for Ribbon Page panels.
        ''' </summary>
        Public Property Discipline As Discipline

        ''' <summary>
        ''' Availability Class Name. Custom choosing control.
        ''' </summary>
        Public Property AvailabilityClassName As String

        ''' <summary>
        ''' Language 
        ''' </summary>
        Public Property LanguageType As LanguageType
            Set(value As LanguageType)
                ' Setting LanguageType also refreshes LanguageTypeString. The reverse is not true,
                ' so writing LanguageTypeString directly leaves the two out of step.
                m_LanguageType = value
                LanguageTypeString = value.ToString()
            End Set
            Get
               Return m_LanguageType
            End Get
        End Property
        ''' <summary>
        ''' Language required. Used for messages.
        ''' </summary>
        Friend Property LanguageTypeString As String
            Get
                Return m_LanguageTypeString
            End Get
            Set(value As String)
                m_LanguageTypeString = value
            End Set
        End Property

        ''' <summary>
        ''' Uses Text as the display name, falling back to FullClassName when Text is null or empty.
        ''' </summary>
        Friend Overrides ReadOnly Property AddInName As String
            Get
                If String.IsNullOrEmpty(m_Text) Then
                    Return FullClassName
                Else
                    Return m_Text
                End If
            End Get
        End Property
        ''' <summary>
        ''' Only this assembly can create commands.
        ''' </summary>
        Friend Sub New()
        End Sub

        Private m_Text As String
        ''' <summary>
        ''' This holds the enum's zero value until set, while LanguageTypeString stays Nothing until
        ''' the LanguageType setter runs.
        ''' </summary>
        Private m_LanguageType As LanguageType
        Private m_LanguageTypeString As String
    End Class

End Namespace
