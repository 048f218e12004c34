' Stand-in for the LORVAVEX framework's wait form LORVAVEX.MINETRA.CoreFoundation.WaitForm1, which
' SplashScreenManager shows while a table verification (CHK) runs.
Namespace LORVAVEX.MINETRA.CoreFoundation

    Public Class WaitForm1
        Inherits DevExpress.XtraWaitForm.WaitForm
    End Class

End Namespace
