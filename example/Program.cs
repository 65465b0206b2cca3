using System;
using System.Windows.Forms;
using SytaZo.SystemFramework.Helper.License;

namespace SytaZo.Example
{
    /// <summary>
    /// A host program as it uses these libraries: the trial check first, then the licence dialog.
    /// </summary>
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();

            var status = new UnlockStatus();
            status.LoadLicense();
            // A trial that may not go on leaves only the trial window, with unlock and purchase.
            if (!status.Controls["unregbutton"].Enabled)
            {
                status.ShowDialog();
                return;
            }

            new LicenseInfo().ShowDialog();
        }
    }
}
