namespace LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
{
    partial class xFEC1120110
    {
        // Required by the Windows Form Designer.
        private System.ComponentModel.IContainer components = null;

        // NOTE: The following procedure is required by the Windows Form Designer.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.LabelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.txtSeriePago = new DevExpress.XtraEditors.TextEdit();
            this.ClientPanel.SuspendLayout();
            this.SuspendLayout();
            //
            // LabelControl1
            //
            this.LabelControl1.Location = new System.Drawing.Point(12, 15);
            this.LabelControl1.Name = "LabelControl1";
            this.LabelControl1.Text = "Serie de pagos";
            //
            // txtSeriePago
            //
            this.txtSeriePago.Location = new System.Drawing.Point(140, 12);
            this.txtSeriePago.Name = "txtSeriePago";
            this.txtSeriePago.ReadOnly = true;
            this.txtSeriePago.Size = new System.Drawing.Size(120, 20);
            //
            // ClientPanel
            //
            this.ClientPanel.Controls.Add(this.LabelControl1);
            this.ClientPanel.Controls.Add(this.txtSeriePago);
            //
            // xFEC1120110
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(600, 220);
            this.Name = "xFEC1120110";
            this.Text = "Pagos";
            this.ClientPanel.ResumeLayout(false);
            this.ClientPanel.PerformLayout();
            this.ResumeLayout(false);
        }

        private DevExpress.XtraEditors.LabelControl LabelControl1;
        private DevExpress.XtraEditors.TextEdit txtSeriePago;
    }
}
