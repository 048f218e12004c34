''' <summary>Shows the stored XML of one comprobante, indented, read-only.</summary>
Public Class xICC120010

    Public Sub New(ByVal XML As String)
        InitializeComponent()
        XmlTextBox.Text = XDocument.Parse(XML).ToString()
    End Sub

End Class
