Option Explicit On

Namespace Global.CALROVIO.Utils

    ''' <summary>
    ''' Runs handlers on the thread that created it (the UI thread) without making the calling
    ''' thread wait. After Dispose, handlers are dropped.
    ''' </summary>
    Public Class UISafeInvoker
        Implements IDisposable

        Private moControl As Control

        Public Sub New()
            moControl = New Control()
            moControl.CreateControl()
            ' Reading Handle makes sure the window exists, so BeginInvoke works from any thread.
            Dim hHandle As IntPtr = moControl.Handle
        End Sub

        Public Sub Invoke(ByVal i_oHandler As EventHandler)
            Invoke(i_oHandler, Me, EventArgs.Empty)
        End Sub

        Public Sub Invoke(ByVal i_oHandler As EventHandler, ByVal i_oSender As Object, ByVal i_oArgs As EventArgs)
            Dim oControl As Control = moControl
            If oControl Is Nothing Then Exit Sub
            Try
                oControl.BeginInvoke(i_oHandler, New Object() {i_oSender, i_oArgs})
            Catch ex As ObjectDisposedException
            Catch ex As InvalidOperationException
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dim oControl As Control = moControl
            moControl = Nothing
            If oControl IsNot Nothing Then oControl.Dispose()
        End Sub

    End Class

End Namespace
