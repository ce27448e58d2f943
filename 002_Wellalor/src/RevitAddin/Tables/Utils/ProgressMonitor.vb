' Tracks the progress of one task at a time through a single shared instance and reports status
' text plus a percentage to a UI callback set with RegisterFunction. StartWork resets the counter
' and the cancellation source. Each UpdateWorkProgress call reports progress and then advances the
' counter. CancelWork marks the source as cancelled, so the next update throws. While Enabled is
' false, StartWork, UpdateWorkProgress and CancelWork return at once.
Imports System.Threading

Namespace Wellalor.RevitAddin.Tables.Utils
    Public NotInheritable Class ProgressMonitor
        Private Shared s_instance As ProgressMonitor
        Public Property Enabled As Boolean
        ''' <summary>
        ''' Get the instance
        ''' </summary>
        Public Shared Function Instance() As ProgressMonitor
            ' Created on the first call; every later call returns the same object.
            If s_instance Is Nothing Then
                s_instance = New ProgressMonitor()
            End If
            Return s_instance
        End Function
        ''' <summary>
        ''' Function delegate
        ''' </summary>
        Public Delegate Sub UpdateProgressStatus(ByVal text As String, ByVal progressIndex As Integer)
        ''' <summary>
        ''' Register the function, it will be called to update UI
        ''' </summary>
        Public Sub RegisterFunction(func As UpdateProgressStatus)
            m_updateProgressBarFunc = func
        End Sub
        ''' <summary>
        ''' Start to work
        ''' </summary>
        ''' <param name="text">Current working status</param>
        ''' <param name="total">Task total</param>
        Public Sub StartWork(ByVal text As String, ByVal total As Integer)
            If Enabled = False Then
                Return
            End If

            ' A fresh source for each run, so a cancellation left from an earlier run does not
            ' stop this one.
            CancelTokenSrc = New CancellationTokenSource()

            m_total = total
            m_index = 0
            m_status = text
            If m_updateProgressBarFunc IsNot Nothing Then
                m_updateProgressBarFunc(text, 0)
            End If
        End Sub
        ''' <summary>
        ''' Update the process status 
        ''' </summary>
        ''' <param name="text">current working task</param>
        Public Sub UpdateWorkProgress(ByVal Optional text As String = Nothing)
            If Enabled = False Then
                Return
            End If

            Dim progressIndex As Integer = 0

            If CancelTokenSrc IsNot Nothing Then
                Dim token As CancellationToken = CancelTokenSrc.Token
                ' After CancelWork, this throws OperationCanceledException and ends the caller's
                ' loop at its next update.
                token.ThrowIfCancellationRequested()
            End If

            ' An empty or missing text keeps the previous status.
            If Not String.IsNullOrEmpty(text) Then
                m_status = text
            End If

            ' A total of zero or less leaves the percentage at 0.
            If m_total > 0 Then
                ' Uses the count before it is incremented, with rounding. With total 3, updates
                ' report 0, 33, then 67.
                progressIndex = CInt(m_index * 100 / m_total)
            End If

            If m_updateProgressBarFunc IsNot Nothing Then
                m_updateProgressBarFunc(m_status, progressIndex)
            End If

            m_index += 1
        End Sub
        ''' <summary>
        ''' Cancel the work
        ''' </summary>
        Public Sub CancelWork()
            If Enabled = False Then
                Return
            End If

            If CancelTokenSrc IsNot Nothing Then
                ' The first call cancels. A second call throws OperationCanceledException to the
                ' caller.
                If Not CancelTokenSrc.IsCancellationRequested Then
                    CancelTokenSrc.Cancel()
                Else
                    Dim token As CancellationToken = CancelTokenSrc.Token
                    token.ThrowIfCancellationRequested()
                End If
            End If
        End Sub

        Private CancelTokenSrc As CancellationTokenSource
        Private MainThread As Progress(Of Integer)

        Private m_total As Integer
        Private m_index As Integer
        Private m_status As String
        Private m_updateProgressBarFunc As UpdateProgressStatus
    End Class
End Namespace
