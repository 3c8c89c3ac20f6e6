using System;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Threading;
using System.Windows.Forms;

namespace ExternalConnector.Tests
{
    /// <summary>Runs form code on a UI thread of its own and answers the modal dialogs it opens.</summary>
    internal static class Ui
    {
        public static void Run(Action action)
        {
            Exception error = null;
            Thread thread = new Thread(() =>
            {
                try { action(); }
                catch (Exception e) { error = e; }
                // forms a test showed and left open would be found by a later test's WhenShown
                foreach (Form left in Application.OpenForms.Cast<Form>().Where(f => !f.InvokeRequired).ToList()) left.Dispose();
            });
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            thread.Join();
            if (error != null) ExceptionDispatchInfo.Capture(error).Throw();
        }

        /// <summary>Once a shown form matching <paramref name="match"/> is open, runs <paramref name="answer"/> on it.</summary>
        public static void WhenShown(Func<Form, bool> match, Action<Form> answer)
        {
            System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && match(f));
                if (form == null) return;
                timer.Stop();
                timer.Dispose();
                answer(form);
            };
            timer.Start();
        }

        /// <summary>
        /// Lets background workers report back to this UI thread: Mono's WindowsFormsSynchronizationContext
        /// posts through one control, made on the first UI thread of the process (an earlier test's,
        /// ended thread), so it is pointed at a control of this thread.
        /// </summary>
        public static void PostToThisThread()
        {
            Control here = new Control();
            here.CreateControl();
            typeof(WindowsFormsSynchronizationContext).GetField("invoke_control", BindingFlags.Static | BindingFlags.NonPublic).SetValue(null, here);
        }

        /// <summary>Presses the button with the given text (access-key ampersands ignored) on a message box.</summary>
        public static void AnswerMessageBox(string buttonText)
        {
            WhenShown(f => f.GetType().Name.Contains("MessageBox"), f =>
                f.Controls.OfType<Button>().First(b => b.Text.Replace("&", "") == buttonText).PerformClick());
        }

        public static T Get<T>(object owner, string field)
        {
            return (T)owner.GetType().GetField(field, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(owner);
        }

        public static void Click(object owner, string handler)
        {
            owner.GetType().GetMethod(handler, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(owner, new object[] { owner, EventArgs.Empty });
        }
    }
}
