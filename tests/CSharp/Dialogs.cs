using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace norrarix.Tests
{
    /// <summary>
    /// Answers the windows that a call opens, from a Windows Forms timer on the test's own thread.
    /// </summary>
    public static class Dialogs
    {
        public static T Answering<T>(Action<Form> answer, Func<T> call)
        {
            var timer = new Timer { Interval = 200 };
            timer.Tick += (s, e) =>
            {
                foreach (var form in Application.OpenForms.Cast<Form>().ToList()) answer(form);
            };
            timer.Start();
            try
            {
                return call();
            }
            finally
            {
                timer.Stop();
            }
        }

        public static IEnumerable<Control> All(Control parent)
        {
            return parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));
        }
    }
}
