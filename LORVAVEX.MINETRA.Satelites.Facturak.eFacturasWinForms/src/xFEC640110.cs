/*
 * Opens two configuration editors as modal dialogs for this form. Each handler first passes its
 * interface's book structure, built from the assembly name, to VerifyBookStruct, then opens an
 * xEBC110014 dialog on the book found by name and on the document number taken from the matching
 * business-layer object. Any exception is shown in a message box prefixed with the handler's name
 * and is not rethrown.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources;
using LORVAVEX.MINETRA.CoreFoundation;
using LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces;

namespace LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
{
    public partial class xFEC640110
    {
        private void PerformStoreProcedureConfigForm()
        {
            try
            {
                var oBAL = new CLS_InterfazStoreProcedureBAL();
                var oBook = new CLS_Book();
                bool lForcedUpdate = false;

                // The structure is verified before GetId looks the book up by name, so the lookup
                // sees the verified structure.
                oBook.VerifyBookStruct(CLS_InterfazStoreProcedureBAL.GetBookStructure(Resources.AssemblyName), ref lForcedUpdate);

                // The using block disposes the dialog after ShowDialog returns, because a form
                // shown modally is not disposed when it closes.
                using (var frm = new xEBC110014())
                {
                    frm.BookId = oBook.GetId("InterfazStoreProcCfg");
                    frm.DocumentNumber = oBAL.GetDocumentId();
                    frm.OnlyOneDocument = true;
                    frm.WindowState = FormWindowState.Normal;
                    frm.ShowDialog();
                }

            }
            catch (Exception exc)
            {
                MessageBox.Show($"PerformStoreProcedureConfigForm: {exc.Message}");
            }
        }

        private void PerformMsDynamicsGPConnectionConfigForm()
        {
            try
            {
                var oBAL = new CLS_InterfazMsDynamicsGPBAL();
                var oBook = new CLS_Book();
                bool lForcedUpdate = false;

                // This follows the same steps as the stored-procedure handler, but uses the GP
                // interface structure and the "Conexion Servidor" book.
                oBook.VerifyBookStruct(CLS_InterfazMsDynamicsGPBAL.GetBookStructure(Resources.AssemblyName), ref lForcedUpdate);

                using (var frm = new xEBC110014())
                {
                    frm.BookId = oBook.GetId("Conexion Servidor");
                    frm.DocumentNumber = oBAL.GetDocumentId();
                    frm.OnlyOneDocument = true;
                    frm.WindowState = FormWindowState.Normal;
                    frm.ShowDialog();
                }

            }
            catch (Exception exc)
            {
                MessageBox.Show($"PerformMsDynamicsGPConnectionConfigForm: {exc.Message}");
            }
        }

        private void xFEC640110_Load(object sender, EventArgs e)
        {
        }
    }
}
