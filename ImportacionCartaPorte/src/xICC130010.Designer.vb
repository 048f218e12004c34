<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class xICC130010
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
        Me.CatalogosDataGridView = New System.Windows.Forms.DataGridView()
        Me.CargarButton = New System.Windows.Forms.Button()
        Me.CsvOpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        CType(Me.CatalogosDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CatalogosDataGridView
        '
        Me.CatalogosDataGridView.AllowUserToAddRows = False
        Me.CatalogosDataGridView.AllowUserToDeleteRows = False
        Me.CatalogosDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.CatalogosDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CatalogosDataGridView.MultiSelect = False
        Me.CatalogosDataGridView.Name = "CatalogosDataGridView"
        Me.CatalogosDataGridView.ReadOnly = True
        Me.CatalogosDataGridView.RowHeadersVisible = False
        Me.CatalogosDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'CargarButton
        '
        Me.CargarButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CargarButton.Name = "CargarButton"
        Me.CargarButton.Size = New System.Drawing.Size(600, 30)
        Me.CargarButton.Text = "Cargar catálogo desde CSV..."
        '
        'CsvOpenFileDialog
        '
        Me.CsvOpenFileDialog.Filter = "CSV (*.csv)|*.csv|Todos los archivos (*.*)|*.*"
        Me.CsvOpenFileDialog.Title = "Archivo del catálogo"
        '
        'xICC130010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 500)
        Me.Controls.Add(Me.CatalogosDataGridView)
        Me.Controls.Add(Me.CargarButton)
        Me.Name = "xICC130010"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Importar Catálogos"
        CType(Me.CatalogosDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CatalogosDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents CargarButton As System.Windows.Forms.Button
    Friend WithEvents CsvOpenFileDialog As System.Windows.Forms.OpenFileDialog
End Class
