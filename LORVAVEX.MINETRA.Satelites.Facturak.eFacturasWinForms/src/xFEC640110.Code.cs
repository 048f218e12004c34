/*
 * Ribbon form whose two designer-wired buttons each call one Perform method: stored-procedure
 * settings or the MS Dynamics GP connection.
 */
using DevExpress.XtraBars;

namespace LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
{
    public partial class xFEC640110
    {
        public xFEC640110()
        {
            InitializeComponent();
        }

        private void bbiStoreProcedure_ItemClick(object sender, ItemClickEventArgs e)
        {
            PerformStoreProcedureConfigForm();
        }

        private void bbiMsDynamicsGP_ItemClick(object sender, ItemClickEventArgs e)
        {
            PerformMsDynamicsGPConnectionConfigForm();
        }
    }
}
