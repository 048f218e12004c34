namespace LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
{
    partial class xFEC640110 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        // Required by the Windows Form Designer.
        private System.ComponentModel.IContainer components = null;

        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // NOTE: The following procedure is required by the Windows Form Designer.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.bbiStoreProcedure = new DevExpress.XtraBars.BarButtonItem();
            this.bbiMsDynamicsGP = new DevExpress.XtraBars.BarButtonItem();
            this.RibbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.RibbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            this.SuspendLayout();
            //
            // RibbonControl
            //
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] { this.bbiStoreProcedure, this.bbiMsDynamicsGP });
            this.RibbonControl.MaxItemId = 3;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] { this.RibbonPage1 });
            //
            // bbiStoreProcedure
            //
            this.bbiStoreProcedure.Caption = "Store Procedure";
            this.bbiStoreProcedure.Id = 1;
            this.bbiStoreProcedure.Name = "bbiStoreProcedure";
            this.bbiStoreProcedure.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.bbiStoreProcedure_ItemClick);
            //
            // bbiMsDynamicsGP
            //
            this.bbiMsDynamicsGP.Caption = "Conexión MS Dynamics GP";
            this.bbiMsDynamicsGP.Id = 2;
            this.bbiMsDynamicsGP.Name = "bbiMsDynamicsGP";
            this.bbiMsDynamicsGP.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.bbiMsDynamicsGP_ItemClick);
            //
            // RibbonPage1
            //
            this.RibbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] { this.RibbonPageGroup1 });
            this.RibbonPage1.Name = "RibbonPage1";
            this.RibbonPage1.Text = "Interfaces";
            //
            // RibbonPageGroup1
            //
            this.RibbonPageGroup1.ItemLinks.Add(this.bbiStoreProcedure);
            this.RibbonPageGroup1.ItemLinks.Add(this.bbiMsDynamicsGP);
            this.RibbonPageGroup1.Name = "RibbonPageGroup1";
            this.RibbonPageGroup1.Text = "Configuración";
            //
            // xFEC640110
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(600, 220);
            this.Name = "xFEC640110";
            this.Text = "Configuración de interfaces";
            this.Load += new System.EventHandler(this.xFEC640110_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            this.ResumeLayout(false);
        }

        private DevExpress.XtraBars.BarButtonItem bbiStoreProcedure;
        private DevExpress.XtraBars.BarButtonItem bbiMsDynamicsGP;
        private DevExpress.XtraBars.Ribbon.RibbonPage RibbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup RibbonPageGroup1;
    }
}
