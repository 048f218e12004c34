' Plain stand-in for the LORVAVEX report runner (CLS_Report) over the Crystal Reports stand-in:
' it loads a report's .rpt file into a ReportDocument and sets its parameter values; a preview is
' a plain window showing the document's content lines, not the report viewer.
Imports System.IO
Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.WinForms.Common

    Public Class CLS_Report
        ''' <summary>Previews (modal) report ReportId, its .rpt written to the RPT folder beside the
        ''' program; Parameters are the values of the report's questions in their order.</summary>
        Public Sub PerformReport(ReportId As Integer, Parameters As ArrayList, Mode As Integer)
            Dim questions = SqlHelper.ExecuteDatatable("SELECT FilterName FROM dbCONF_REPORTES_PREGUNTAS WHERE ReportId = @id ORDER BY Position",
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, SqlArg("@id", ReportId))
            Dim values As New Hashtable()
            For i = 0 To Math.Min(questions.Rows.Count, Parameters.Count) - 1
                values(questions.Rows(i)("FilterName").ToString()) = Parameters(i)
            Next
            Dim rptPath = New CLS_ReportBAL().GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), ReportId)
            Using rpt = LoadRPT(rptPath, values), preview As New Form With {.Text = "Vista previa", .Width = 640, .Height = 480, .StartPosition = FormStartPosition.CenterScreen}
                preview.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill,
                    .Text = String.Join(Environment.NewLine, rpt.ContentLines())})
                preview.ShowDialog()
            End Using
        End Sub

        ''' <summary>The report file loaded, with each parameter (name → value) set.</summary>
        Public Shared Function LoadRPT(RptPath As String, Parameters As Hashtable) As ReportDocument
            Dim rpt As New ReportDocument()
            rpt.Load(RptPath)
            For Each p As DictionaryEntry In Parameters
                rpt.SetParameterValue(p.Key.ToString(), p.Value)
            Next
            Return rpt
        End Function
    End Class

End Namespace
