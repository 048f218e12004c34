' Stand-in for the LORVAVEX background-task callbacks (EVRERA and PROCNASA spellings): a worker
' reports a step through FireEvent, the window that subscribed to GralCallBack receives it.
Namespace LORVAVEX.EVRERA.BackgroundTask
    Public Class CLS_BackgroundCallBack
        Public Event GralCallBack(sender As Object, e As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponse)

        ''' <summary>Raises GralCallBack on the caller's thread (often a worker thread).</summary>
        Public Sub FireEvent(Info As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo)
            RaiseEvent GralCallBack(Me, New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponse(Info))
        End Sub
    End Class
End Namespace

Namespace LORVAVEX.PROCNASA.BackgroundTask
    ''' <summary>The PROCNASA spelling is the EVRERA callback, so one instance serves properties of either type.</summary>
    Public Class CLS_BackgroundCallBack
        Inherits LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack
    End Class

    Public Class CLS_BackgroundResponse
        Inherits EventArgs

        Public Sub New(Response As CLS_BackgroundResponseInfo)
            Me.Response = Response
        End Sub

        Public ReadOnly Property Response As CLS_BackgroundResponseInfo
    End Class

    Public Class CLS_BackgroundResponseInfo
        Public Property StepCustom As String
    End Class
End Namespace
