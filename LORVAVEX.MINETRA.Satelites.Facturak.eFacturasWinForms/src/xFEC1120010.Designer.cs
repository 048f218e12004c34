namespace LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
{
    partial class xFEC1120010
    {
        // Required by the Windows Form Designer.
        private System.ComponentModel.IContainer components = null;

        // NOTE: The following procedure is required by the Windows Form Designer.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.LabelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.txtSeriePago = new DevExpress.XtraEditors.TextEdit();
            this.LabelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.txtLugarExpedicion = new DevExpress.XtraEditors.TextEdit();
            this.LabelControl3 = new DevExpress.XtraEditors.LabelControl();
            this.cboSucursal = new DevExpress.XtraEditors.ComboBoxEdit();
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
            // LabelControl2
            //
            this.LabelControl2.Location = new System.Drawing.Point(12, 41);
            this.LabelControl2.Name = "LabelControl2";
            this.LabelControl2.Text = "Lugar de expedición";
            //
            // txtLugarExpedicion
            //
            this.txtLugarExpedicion.Location = new System.Drawing.Point(140, 38);
            this.txtLugarExpedicion.Name = "txtLugarExpedicion";
            this.txtLugarExpedicion.ReadOnly = true;
            this.txtLugarExpedicion.Size = new System.Drawing.Size(120, 20);
            //
            // LabelControl3
            //
            this.LabelControl3.Location = new System.Drawing.Point(12, 67);
            this.LabelControl3.Name = "LabelControl3";
            this.LabelControl3.Text = "Sucursal";
            //
            // cboSucursal
            //
            this.cboSucursal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboSucursal.Location = new System.Drawing.Point(140, 64);
            this.cboSucursal.Name = "cboSucursal";
            this.cboSucursal.Size = new System.Drawing.Size(300, 20);
            //
            // ClientPanel
            //
            this.ClientPanel.Controls.Add(this.LabelControl1);
            this.ClientPanel.Controls.Add(this.txtSeriePago);
            this.ClientPanel.Controls.Add(this.LabelControl2);
            this.ClientPanel.Controls.Add(this.txtLugarExpedicion);
            this.ClientPanel.Controls.Add(this.LabelControl3);
            this.ClientPanel.Controls.Add(this.cboSucursal);
            //
            // xFEC1120010
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(600, 260);
            this.Name = "xFEC1120010";
            this.Text = "Pagos";
            this.ClientPanel.ResumeLayout(false);
            this.ClientPanel.PerformLayout();
            this.ResumeLayout(false);
        }

        private DevExpress.XtraEditors.LabelControl LabelControl1;
        private DevExpress.XtraEditors.TextEdit txtSeriePago;
        private DevExpress.XtraEditors.LabelControl LabelControl2;
        private DevExpress.XtraEditors.TextEdit txtLugarExpedicion;
        private DevExpress.XtraEditors.LabelControl LabelControl3;
        private DevExpress.XtraEditors.ComboBoxEdit cboSucursal;
    }
}
