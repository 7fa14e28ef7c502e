/*
 * Plays the user for WinForms tests. A background thread polls Application.OpenForms every 150 ms
 * and takes each visible form only once. Message boxes have their text stored and are closed; any
 * other form is passed to the script on that form's own UI thread via BeginInvoke. The first
 * exception a script throws is kept and rethrown by Dispose, so failed assertions inside scripts
 * fail the test. The assembly attribute disables parallel tests, because OpenForms, the activation
 * files and CLOUDAPI_URL are shared by the whole process.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;

[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace CloudApiClient.Tests
{
    /// <summary>
    /// Plays the user: every window that opens is handed once to the script on its own thread; message
    /// boxes are read into Messages and closed.
    /// </summary>
    public sealed class UiDriver : IDisposable
    {
        public readonly List<string> Messages = new List<string>();
        private readonly Action<Form> script;
        /// <summary>
        /// Touched only by the polling thread, so it needs no lock.
        /// </summary>
        private readonly HashSet<Form> seen = new HashSet<Form>();
        private readonly Thread thread;
        private volatile bool running = true;
        private Exception failure;

        public UiDriver(Action<Form> script)
        {
            this.script = script;
            thread = new Thread(Poll) { IsBackground = true };
            thread.Start();
        }

        private void Poll()
        {
            while (running)
            {
                Thread.Sleep(150);
                Form[] forms;
                try
                {
                    // OpenForms can change while it is being copied, which throws
                    // InvalidOperationException; that round is skipped and the next poll retries.
                    forms = Application.OpenForms.Cast<Form>().ToArray();
                }
                catch (InvalidOperationException)
                {
                    continue;
                }
                foreach (var form in forms.Where(f => f.IsHandleCreated && f.Visible && !seen.Contains(f)))
                {
                    seen.Add(form);
                    // Message boxes are recognised by a private instance field named msgbox_text
                    // on their form type, and the text is read from it.
                    var text = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
                    if (text != null)
                    {
                        lock (Messages) Messages.Add((string)text.GetValue(form));
                        // BeginInvoke runs the close on the form's UI thread and leaves the
                        // polling thread free.
                        form.BeginInvoke(new Action(form.Close));
                    }
                    else
                    {
                        form.BeginInvoke(new Action(() => Play(form)));
                    }
                }
            }
        }

        private void Play(Form form)
        {
            try
            {
                script(form);
            }
            catch (Exception ex)
            {
                // Only the first failure is kept. Closing the form lets the ShowDialog that the
                // test is blocked on return.
                failure = failure ?? ex;
                form.Close();
            }
        }

        /// <summary>
        /// The value of the field of that name, declared by the owner's type or a base type.
        /// </summary>
        public static T Get<T>(object owner, string field)
        {
            var type = owner.GetType();
            // GetField with NonPublic does not find private fields declared by a base type, so the
            // loop climbs the hierarchy to the type that declares the field.
            while (type.GetField(field, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance) == null)
            {
                type = type.BaseType;
            }
            return (T)type.GetField(field, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).GetValue(owner);
        }

        public static void Click(object owner, string button)
        {
            Get<Button>(owner, button).PerformClick();
        }

        public void Dispose()
        {
            // Polling stops before the join, so the thread ends within one sleep. The first script
            // failure is then rethrown, wrapped.
            running = false;
            thread.Join();
            if (failure != null)
            {
                throw new Exception("The script failed: " + failure.Message, failure);
            }
        }
    }
}
