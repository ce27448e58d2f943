' Defines exception classes that all derive from a local root class, which itself derives from
' System.Exception. A single handler on that root catches every one of them. The subclasses pass a
' message, and where accepted an inner exception, up to System.Exception. One subclass also
' carries the attribute data it was raised for.
Namespace Wellalor.RevitAddin.Tables.Exceptions

    ''' <summary>
    ''' Shares its name with System.ApplicationException but does not derive from it. Inside this
    ''' namespace the unqualified name resolves to this class.
    ''' </summary>
    Public Class ApplicationException
        Inherits System.Exception
        ''' <summary>
        ''' New() with no arguments leaves the message Nothing, so System.Exception supplies its
        ''' default message and there is no inner exception.
        ''' </summary>
        Public Sub New(Optional message As String = Nothing, Optional exception As System.Exception = Nothing)
            MyBase.New(message, exception)
        End Sub
    End Class

    Public Class AttributeException
        Inherits ApplicationException
        Public ReadOnly Property Attribute As Wellalor.RevitAddin.Tables.Data.ObjectAttributeData

        Public Sub New(message As String, attribute As Wellalor.RevitAddin.Tables.Data.ObjectAttributeData)
            MyBase.New(message)
            ' Assigns the backing field, since the read-only auto-property can be set only here.
            _Attribute = attribute
        End Sub
    End Class

    Public Class InvalidDefinedNameException
        Inherits ApplicationException

        ''' <summary>
        ''' The name passed in becomes the exception message.
        ''' </summary>
        Public Sub New(name As String)
            MyBase.New(name)
        End Sub
    End Class

    Public Class InvalidArgumentException
        Inherits ApplicationException
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(message As String, exception As System.Exception)
            MyBase.New(message, exception)
        End Sub
    End Class

    Public Class InvalidDataException
        Inherits ApplicationException
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(message As String, exception As System.Exception)
            MyBase.New(message, exception)
        End Sub
    End Class

    ''' <summary>
    ''' Derives from the local root, not System.InvalidOperationException, so a handler for the
    ''' system type will not catch it.
    ''' </summary>
    Public Class InvalidOperationException
        Inherits ApplicationException
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(message As String, exception As System.Exception)
            MyBase.New(message, exception)
        End Sub
    End Class

End Namespace
