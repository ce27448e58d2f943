' Intercepts each call made through a proxy of T and forwards it by reflection to the stored
' target with the call's input arguments. The outcome is wrapped in a ReturnMessage: the result on
' success, or the exception after tracing it. Console writes are coloured red and the colour is
' reset afterwards.
Imports System.Reflection
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports Wellalor.RevitAddin.Tables.Logger

Namespace Wellalor.RevitAddin.Tables.Utils
    Public Class DynamicProxy(Of T)
        Inherits RealProxy

        Private Sub WriteToConsole(message As String, Optional arg As Object = Nothing)
            Console.ForegroundColor = ConsoleColor.Red
            Console.WriteLine(message, arg)
            Console.ResetColor()
        End Sub

        Public Overrides Function Invoke(msg As IMessage) As IMessage
            Dim methodCall = TryCast(msg, IMethodCallMessage)
            Dim whateverMethod = TryCast(methodCall.MethodBase, MethodInfo)

            WriteToConsole("", methodCall.MethodName)

            Try
                Dim result = whateverMethod.Invoke(_safeTarget, methodCall.InArgs)
                WriteToConsole("", methodCall.MethodName)
                ' No out arguments are passed back, so ByRef results of the target method do not
                ' reach the caller.
                Return New ReturnMessage(result, Nothing, 0, methodCall.LogicalCallContext, methodCall)
            Catch e As Exception
                WriteToConsole(String.Format("", e, methodCall.MethodName), Nothing)
                Trace.TraceError(e.ToString())
                ' Returning the exception inside the message makes the proxy rethrow it at the
                ' caller.
                Return New ReturnMessage(e, methodCall)
            End Try
        End Function

        Private ReadOnly _safeTarget As T

    End Class

End Namespace
