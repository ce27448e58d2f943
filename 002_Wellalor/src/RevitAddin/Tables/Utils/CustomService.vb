' Wraps a spreadsheet command factory service. Ids registered through AddCustomCommand are
' answered with the registered command object, and every other id is passed on to the wrapped
' service. Registration has to happen before the control requests that id. The same instance is
' handed back on each request.
Imports DevExpress.Spreadsheet.Commands
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Commands
Imports DevExpress.XtraSpreadsheet.Services
Imports Wellalor.RevitAddin.Tables.Logger

Namespace Wellalor.RevitAddin.Tables.Utils
    Public Class CustomService
        Inherits SpreadsheetCommandFactoryServiceWrapper

        Dim dicCommandid As New Dictionary(Of SpreadsheetCommandId, SpreadsheetCommand)

        Public Sub New(service As ISpreadsheetCommandFactoryService)
            MyBase.New(service)
        End Sub
        Private _control As SpreadsheetControl
        Public Property Control() As SpreadsheetControl
            Get
                Return Me._control
            End Get
            Set(ByVal value As SpreadsheetControl)
                Me._control = value
            End Set
        End Property

        ''' <summary>
        ''' Registering an id a second time replaces the earlier command, so the last call for an id
        ''' wins.
        ''' </summary>
        Public Sub AddCustomCommand(ByVal commandid As SpreadsheetCommandId, ByVal command As SpreadsheetCommand)
            If Not dicCommandid.ContainsKey(commandid) Then
                dicCommandid.Add(commandid, command)
            Else
                dicCommandid(commandid) = command
            End If
        End Sub

        Public Overrides Function CreateCommand(ByVal id As SpreadsheetCommandId) As SpreadsheetCommand
            If dicCommandid.ContainsKey(id) Then
                Return dicCommandid(id)
            End If
            Return MyBase.CreateCommand(id)
        End Function

    End Class

End Namespace
