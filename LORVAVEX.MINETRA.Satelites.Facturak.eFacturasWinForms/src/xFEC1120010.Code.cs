/*
 * Fills the payments form when it loads. It reads the general configuration and the branch list
 * through the business-layer objects. It then shows the payment series and place of issue, and
 * adds each branch to the branch drop-down. Any failure during loading is reported in a message
 * box instead of propagating.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak;
using LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
{
    public partial class xFEC1120010
    {
        private string CuentaContableCliente;
        private string ErrorMessage;
        private string PredefinedFilter;
        private CLS_GeneralConfigInfo gGeneralConfig;
        private CLS_GeneralConfigBAL GeneraConfigBAL;
        private CLS_SucursalBAL SucursalBAL;
        private List<CLS_SurcursalInfo> SucursalesInfo;
        private string TipoRelacion;
        private string UUIDRelacionado;
        private string SucursalIDAux;
        private string CodigoPostalSucursal;
        private string NombreSucursal;
        private CLS_SurcursalInfo S_SucursalInfo;
        private CLS_Pago Pago;

        private void xFEC1120010_Load(object sender, EventArgs e)
        {
            try
            {
                // Both reads run before any control is touched, so if either throws, the text
                // boxes and the drop-down keep their previous contents.
                gGeneralConfig = GeneraConfigBAL.GetGeneralConfig();
                SucursalesInfo = SucursalBAL.GetSucursales();

                txtSeriePago.Text = gGeneralConfig.SeriePago;
                txtLugarExpedicion.Text = gGeneralConfig.LugarExpedicion;
                // Clearing first means the list holds only the branches from this read.
                cboSucursal.Properties.Items.Clear();
                foreach (var oSucursal in SucursalesInfo)
                {
                    // Each entry reads like "3 - Centro (06000)": branch ID, name, then postal
                    // code in parentheses.
                    cboSucursal.Properties.Items.Add($"{oSucursal.SucursalID} - {oSucursal.Nombre} ({oSucursal.CodigoPostal})");
                }
            }
            catch (Exception exc)
            {
                // Only the exception message is shown, prefixed with the handler name, and the
                // form stays open.
                MessageBox.Show($"xFEC1120010_Load: {exc.Message}");
            }
        }
    }
}
