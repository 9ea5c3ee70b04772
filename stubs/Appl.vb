' Stand-in for the designer program's application services (com.sap.bi.et.common.appl): the log
' channels and the busy state of the user interface.
Namespace com.sap.bi.et.common.appl

    ''' <summary>
    ''' Two log channels that write to the trace. They only record: they never throw and never show
    ''' a dialog, because they are called from Catch blocks and fill loops.
    ''' </summary>
    Public Class Log
        Public Shared ReadOnly Debug As New Log("Debug")
        Public Shared ReadOnly Trace As New Log("Trace")

        Private ReadOnly mChannel As String

        Private Sub New(ByVal iChannel As String)
            mChannel = iChannel
        End Sub

        Public Shared Sub Push(ByVal iMsg As String)
            Write("Push", iMsg)
        End Sub

        Public Sub Fail(ByVal iMsg As String, Optional ByVal iDetail As String = "")
            Write(mChannel, "Fail: " & iMsg & " " & iDetail)
        End Sub

        Public Sub Assert(ByVal iCond As Boolean, ByVal iMsg As String, Optional ByVal iDetail As String = "")
            If Not iCond Then Write(mChannel, "Assert: " & iMsg & " " & iDetail)
        End Sub

        Public Sub Exception(ByVal iEx As Exception, Optional ByVal iInfo As String = Nothing)
            Write(mChannel, "Exception: " & iInfo & " " & If(iEx Is Nothing, "", iEx.ToString()))
        End Sub

        Public Sub Exception(ByVal iMsg As String, ByVal iEx As Exception)
            Exception(iEx, iMsg)
        End Sub

        Private Shared Sub Write(ByVal iChannel As String, ByVal iText As String)
            Try
                System.Diagnostics.Trace.WriteLine(iText, iChannel)
            Catch
            End Try
        End Sub
    End Class

    Public Enum [Call]
        Other
    End Enum

    ''' <summary>
    ''' The application's busy flag: while one user action runs, another on its window is blocked.
    ''' A modal dialog that the action shows is part of it: while that dialog holds the window, an
    ''' action started in the dialog runs, and its own Busy/Free pair leaves the outer action busy.
    ''' </summary>
    Public Class State
        Private Shared ReadOnly mBusyCtls As New Collections.Generic.Stack(Of Control)

        Public Shared Function isBlocked(ByVal iShowMessage As Boolean) As Boolean
            Dim lBlocked As Boolean = False
            If mBusyCtls.Count > 0 Then
                ' The window of the innermost action takes no input while a modal dialog holds it.
                Dim lForm As Form = If(mBusyCtls.Peek() Is Nothing, Nothing, mBusyCtls.Peek().FindForm())
                lBlocked = lForm Is Nothing OrElse lForm.CanFocus
            End If
            If lBlocked AndAlso iShowMessage Then Log.Trace.Fail("Blocked: another action is running")
            Return lBlocked
        End Function

        Public Shared Sub Busy(ByVal iCall As [Call], ByVal iText As String, ByVal iCtl As Control)
            mBusyCtls.Push(iCtl)
            If iCtl IsNot Nothing Then iCtl.Cursor = Cursors.WaitCursor
        End Sub

        Public Shared Sub Free()
            If mBusyCtls.Count = 0 Then Return
            Dim lCtl As Control = mBusyCtls.Pop()
            If lCtl IsNot Nothing Then lCtl.Cursor = Cursors.Default
        End Sub
    End Class

End Namespace
