' Plain stand-in for the Crystal Reports engine (CrystalDecisions.CrystalReports.Engine.ReportDocument,
' CrystalDecisions.Shared.ExportFormatType): it loads a report file, takes parameter values and
' exports a one-page PDF naming the report and those values. It does not run the report's design.
Imports System.IO
Imports System.Text

Namespace CrystalDecisions.Shared

    Public Enum ExportFormatType
        PortableDocFormat
    End Enum

End Namespace

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Implements IDisposable

        Private ReadOnly _parameters As New List(Of KeyValuePair(Of String, Object))

        ''' <summary>Full path of the loaded report file; Nothing before Load.</summary>
        Public ReadOnly Property FileName As String

        Public Sub Load(filename As String)
            If Not File.Exists(filename) Then Throw New FileNotFoundException("No se encontró el archivo del reporte: " & filename, filename)
            _FileName = Path.GetFullPath(filename)
        End Sub

        Public Sub SetParameterValue(name As String, val As Object)
            _parameters.RemoveAll(Function(p) p.Key = name)
            _parameters.Add(New KeyValuePair(Of String, Object)(name, val))
        End Sub

        ''' <summary>The lines this stand-in prints: report name, file, then each parameter and its value.
        ''' The PDF export shows them, and so may a preview.</summary>
        Public Function ContentLines() As List(Of String)
            Dim lines As New List(Of String) From {
                "Reporte: " & Path.GetFileNameWithoutExtension(FileName),
                "Archivo: " & FileName,
                "Parámetros:"}
            For Each p In _parameters
                lines.Add("  " & p.Key & " = " & Convert.ToString(p.Value))
            Next
            If _parameters.Count = 0 Then lines.Add("  (ninguno)")
            Return lines
        End Function

        ''' <summary>Writes ContentLines as a one-page PDF (Helvetica, Latin-1 text) to fileName.</summary>
        Public Sub ExportToDisk(formatType As CrystalDecisions.Shared.ExportFormatType, fileName As String)
            Dim latin1 = Encoding.GetEncoding("iso-8859-1")
            Dim content As New StringBuilder("BT /F1 11 Tf 14 TL 50 750 Td" & vbLf)
            For Each line In ContentLines()
                content.Append("(").Append(line.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")).Append(") Tj T*" & vbLf)
            Next
            content.Append("ET")
            Dim objects As String() = {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Resources << /Font << /F1 4 0 R >> >> /Contents 5 0 R >>",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>",
                "<< /Length " & latin1.GetByteCount(content.ToString()) & " >>" & vbLf & "stream" & vbLf & content.ToString() & vbLf & "endstream"}
            Using pdf As New MemoryStream()
                Dim write = Sub(text As String)
                                Dim bytes = latin1.GetBytes(text)
                                pdf.Write(bytes, 0, bytes.Length)
                            End Sub
                write("%PDF-1.4" & vbLf)
                Dim offsets As New List(Of Long)
                For i = 0 To objects.Length - 1
                    offsets.Add(pdf.Position)
                    write((i + 1) & " 0 obj" & vbLf & objects(i) & vbLf & "endobj" & vbLf)
                Next
                Dim xref = pdf.Position
                write("xref" & vbLf & "0 " & (objects.Length + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each offset In offsets
                    write(offset.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                write("trailer" & vbLf & "<< /Size " & (objects.Length + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
                File.WriteAllBytes(fileName, pdf.ToArray())
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _parameters.Clear()
        End Sub
    End Class

End Namespace
