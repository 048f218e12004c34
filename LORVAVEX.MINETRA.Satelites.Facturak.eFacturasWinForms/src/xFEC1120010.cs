/*
 * Ribbon form whose constructor attaches the Load handler, gives each field a starting value and
 * then builds the designer controls. Dispose releases the designer's component container, then the
 * base form.
 */
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;
using DevExpress.XtraSplashScreen;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak;
using LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
{
    public partial class xFEC1120010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {

        // Descripción: Forma de Pagos

        public xFEC1120010()
        {
            Load += xFEC1120010_Load;
            // Text fields start as empty strings, while ErrorMessage and S_SucursalInfo are left
            // null on purpose.
            CuentaContableCliente = "";
            ErrorMessage = null;
            PredefinedFilter = "";
            gGeneralConfig = new CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo();
            GeneraConfigBAL = new CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL();
            SucursalBAL = new BusinessLayer.CLS_SucursalBAL();
            SucursalesInfo = new List<CLS_SurcursalInfo>();
            TipoRelacion = "";
            UUIDRelacionado = "";
            SucursalIDAux = "";
            CodigoPostalSucursal = "";
            NombreSucursal = "";
            S_SucursalInfo = null;
            Pago = new EntityObjects.Complementos.CLS_Pago();
            // InitializeComponent runs last, after every field above has its starting value.
            InitializeComponent();
        }
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // Managed components are released only when disposing is true, and only if the
                // designer created a container.
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                // Being in finally, base disposal still runs if releasing the components throws.
                base.Dispose(disposing);
            }
        }
    }
}
