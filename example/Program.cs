using System;
using System.IO;
using System.Windows.Forms;
using SytaZo.File.Answer.UserControls;
using SytaZo.SystemFramework.Helper.License;

namespace SytaZo.Example
{
    /// <summary>
    /// A host program as it uses these libraries: the trial check first, then the licence dialog,
    /// then a window with the answer file named on the command line.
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

            var answerFile = new AnswerFile { Dock = DockStyle.Fill };
            var window = new Form { Text = "Answer file", ClientSize = answerFile.Size };
            window.Controls.Add(answerFile);
            if (args.Length > 0)
            {
                answerFile.Title = Path.GetFileName(args[0]);
                answerFile.FileName = args[0];
            }
            Application.Run(window);
        }
    }
}
