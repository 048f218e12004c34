/*
 * Reads the general configuration when the form loads and shows its payment series in the
 * read-only series box. The constructor attaches this handler to Load and creates the
 * configuration object it uses.
 */
using System;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
{
    public partial class xFEC1120110
    {
        private string CuentaContableCliente;
        private string ErrorMessage;
        private CLS_GeneralConfigInfo gGeneralConfig;
        private CLS_GeneralConfigBAL GeneraConfigBAL;
        private CLS_Pago Pago;

        private void xFEC1120010_Load(object sender, EventArgs e)
        {
            try
            {
                gGeneralConfig = GeneraConfigBAL.GetGeneralConfig();
                txtSeriePago.Text = gGeneralConfig.SeriePago;
            }
            catch (Exception exc)
            {
                // On error the user sees a message box and the series box is left unset.
                MessageBox.Show($"xFEC1120010_Load: {exc.Message}");
            }
        }
    }
}
