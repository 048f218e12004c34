<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class xICC120010
    Inherits DevExpress.XtraEditors.XtraForm

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.XmlTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'XmlTextBox
        '
        Me.XmlTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XmlTextBox.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.XmlTextBox.Multiline = True
        Me.XmlTextBox.Name = "XmlTextBox"
        Me.XmlTextBox.ReadOnly = True
        Me.XmlTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.XmlTextBox.WordWrap = False
        '
        'xICC120010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.XmlTextBox)
        Me.Name = "xICC120010"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Ver XML"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents XmlTextBox As System.Windows.Forms.TextBox
End Class
