' Runs a two-phase carta porte import for the module picked in a combo box. First it inserts and
' validates control records, then it calls ImportXML, each on a background task awaited from the
' UI. The callback object created on load is handed to the import business object, so its
' "PROGRESS" notifications move the progress bar. Before the import, the handler resets the
' counter and reads the pending-record count. On success it reports and closes the form; on
' failure it shows the exception message.
Imports ImportacionCartaPorteCore.General
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports ImportacionCartaPorteCore.BusinessLayer

Public Class ImportCartaPorteForm
    Private ImportacionCartaPorteBAL As New CLS_ImportacionCartaPorte_BAL
    Private modulo As CLS_Enumeradores.eModuleName = CLS_Enumeradores.eModuleName.AUDITANET
    ''' <summary>
    ''' Pending-record count for the chosen module, read just before the import phase; it is the
    ''' denominator of the progress percentage.
    ''' </summary>
    Private regfalt As Integer
    Dim CallBack As CLS_BackgroundCallBack
    ''' <summary>
    ''' Incremented once per PROGRESS notification and reset to 0 before each import run.
    ''' </summary>
    Private RegistrosProcesados As Integer = 0
    Private Sub ImportCartaPorteForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        MarqueeProgressBarControl1.Properties.Stopped = True
        CallBack = New CLS_BackgroundCallBack
        AddHandler CallBack.GralCallBack, AddressOf Callback_GralCallBack
    End Sub
    Private Async Sub IniciarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles IniciarBarButtonItem.ItemClick
        ' bEnableEvents guards against re-entry: it is cleared while the import runs, so repeated
        ' clicks are ignored, and the outer Finally restores it even after an error.
        If Me.bEnableEvents Then
            Try
                Try
                    Me.bEnableEvents = False
                    ' Text matching no case keeps the previous module value, which starts as
                    ' AUDITANET.
                    Select Case ModuloComboBoxEdit.EditValue.ToString.ToUpper
                        Case "AUDITANET (SAT)"
                            modulo = CLS_Enumeradores.eModuleName.AUDITANET
                        Case "GUARDATA (ERP)"
                            modulo = CLS_Enumeradores.eModuleName.GUARDATA
                        Case "VALIDANET (RECIBIDAS)"
                            modulo = CLS_Enumeradores.eModuleName.VALIDANET
                    End Select

                    MarqueeProgressBarControl1.Properties.Stopped = False
                    Await Task.Run(Sub() PerformOptionInsertAndValidateControlImportacion(modulo))
                    MarqueeProgressBarControl1.Properties.Stopped = True


                    Try

                        ProgressBarControl1.EditValue = 0
                        RegistrosProcesados = 0
                        regfalt = ImportacionCartaPorteBAL.getCantFaltxImport(modulo)
                        Await Task.Run(Sub() PerformOptionImportacion(modulo))
                    Finally
                        ' Runs even if the import throws, so the bar always ends at 100.
                        ProgressBarControl1.EditValue = 100
                    End Try

                    ' Reached only when both steps finish without an exception; otherwise the form
                    ' stays open and the Catch shows the error.
                    ResultadoTextEdit.Text = "Proceso de importación finalizada correctamente"
                    MessageBox.Show(ResultadoTextEdit.Text, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                Catch ex As Exception
                    ResultadoTextEdit.Text = ex.Message
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            Finally
                Me.bEnableEvents = True
            End Try
        End If
    End Sub
    Private Sub Callback_GralCallBack(sender As Object, e As CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom
                Case "PROGRESS"
                    RegistrosProcesados += 1
                    ' With regfalt = 200, after 50 notifications the value is 100 / 200 * 50 = 25.
                    ' Clamping to 99 leaves 100 for the Finally step. Math.Max(1, ...) avoids
                    ' dividing by zero when nothing is pending.
                    ProgressBarControl1.EditValue = Math.Min(99, Math.Max(0, ((100 / Math.Max(1, regfalt)) * RegistrosProcesados)))
            End Select
        Catch ex As Exception
        End Try
    End Sub
    Private Sub PerformOptionImportacion(Modulo As CLS_Enumeradores.eModuleName)
        ' A fresh instance rather than the form's field, given the system connection string and
        ' the shared callback so progress events reach this form.
        Dim importacioncore As New ImportacionCartaPorteCore.BusinessLayer.CLS_ImportacionCartaPorte_BAL() With {
          .ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString,
          .callback = CallBack
        }
        importacioncore.ImportXML(Modulo)
    End Sub

    Private Sub PerformOptionInsertAndValidateControlImportacion(Modulo As CLS_Enumeradores.eModuleName)
        ' No callback is attached here, so during this phase only the marquee bar shows activity.
        Dim controlbl As New ImportacionCartaPorteCore.BusinessLayer.CLS_ControlImportacion_BAL()
        controlbl.InsertAndValidateControlImportacion(Modulo)
    End Sub

End Class
