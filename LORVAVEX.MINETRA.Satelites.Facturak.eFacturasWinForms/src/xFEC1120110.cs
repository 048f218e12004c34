/*
 * Sets up a partial ribbon form. The constructor wires a Load handler and gives the fields their
 * starting values before the designer builds the controls. Dispose releases the designer's
 * component container, then lets the base form clean up.
 */
namespace LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
{
    using Microsoft.VisualBasic.CompilerServices;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;
    using System.Xml.Serialization;

    public partial class xFEC1120110 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // Components are released only on an explicit dispose, not from a finalizer, and
                // only if the designer created a container.
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                // The finally block makes the base form dispose even if releasing the components
                // throws.
                base.Dispose(disposing);
            }
        }

        public xFEC1120110()
        {
            // The handler runs later, when the form first loads, not during construction.
            Load += xFEC1120010_Load;
            CuentaContableCliente = "";
            ErrorMessage = null;
            gGeneralConfig = new CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo();
            GeneraConfigBAL = new CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL();
            Pago = new Satelites.Facturak.EntityObjects.Complementos.CLS_Pago();
            // This call is required by the Windows Form Designer.
            InitializeComponent();
        }
    }
}
