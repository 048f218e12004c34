using System;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms;

namespace FacturakExample
{
    // Opens the satellite's forms one after another (close one to get the next), or only the ones
    // named as arguments. The database comes from LORVAVEX.sys beside the program (stubs/db/setup).
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            LORVAVEX.PROCNASA.GLOBAL.GlobalVariables.CONFIG.Read();
            Application.EnableVisualStyles();
            foreach (var name in args.Length > 0 ? args : new[] { "xFEC1120010", "xFEC1120110", "xFEC640110" })
            {
                Form form;
                switch (name)
                {
                    case "xFEC1120010": form = new xFEC1120010(); break;
                    case "xFEC1120110": form = new xFEC1120110(); break;
                    case "xFEC640110": form = new xFEC640110(); break;
                    default: Console.WriteLine($"Forma desconocida: {name}"); continue;
                }
                using (form) form.ShowDialog();
            }
        }
    }
}
