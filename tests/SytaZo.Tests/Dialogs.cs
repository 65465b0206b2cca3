using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace SytaZo.Tests
{
    /// <summary>
    /// Answers the modal dialogs a call opens, as a user would: each one that shows while the call
    /// runs is closed with the given result, and its caption is recorded. fill, where given, first
    /// fills in each one, as a user types into it.
    /// </summary>
    static class Dialogs
    {
        public static List<string> Answer(Action action, DialogResult result = DialogResult.Cancel, Action<Form> fill = null)
        {
            var seen = new List<string>();
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f.Visible).ToList())
                {
                    seen.Add(f.Text);
                    if (fill != null) fill(f);
                    f.DialogResult = result;
                }
            };
            timer.Start();
            try { action(); }
            finally { timer.Stop(); timer.Dispose(); }
            return seen;
        }
    }
}
