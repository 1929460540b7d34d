using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace Impedance.Tests
{
    /// <summary>
    /// While alive, closes every modal dialog (MessageBox.Show, Form.ShowDialog) that opens on the
    /// thread that made it, answering the given result, and records its text.
    /// Create it on the test's thread: a WinForms timer polls Application.OpenForms inside the
    /// dialog's own message loop.
    /// </summary>
    public sealed class DialogCloser : IDisposable
    {
        private readonly Timer timer = new Timer { Interval = 20 };

        // Dialogs being closed: a dialog's FormClosing may show one of its own (an exit question),
        // so the close runs after the tick, leaving the timer free to answer that one too.
        private readonly HashSet<Form> closing = new HashSet<Form>();

        /// <summary>The result given to each dialog (default OK); may change between dialogs.</summary>
        public DialogResult Answer { get; set; }

        /// <summary>Message text of each closed message box (a form's Text for other dialogs), in order.</summary>
        public List<string> Texts { get; } = new List<string>();

        /// <summary>When set, a file dialog (open or save) gets this file name and is accepted.</summary>
        public string FileName { get; set; }

        public DialogCloser(DialogResult answer = DialogResult.OK)
        {
            Answer = answer;
            timer.Tick += (s, e) => CloseModal();
            timer.Start();
        }

        private void CloseModal()
        {
            foreach (Form form in Application.OpenForms.OfType<Form>().ToList())
            {
                if (!form.Modal || !form.Visible || form.IsDisposed || closing.Contains(form)) continue;
                if (FileName != null && form.AcceptButton != null && form.ActiveControl is ComboBox)
                {
                    form.ActiveControl.Text = FileName;
                    form.AcceptButton.PerformClick();
                    continue;
                }
                FieldInfo text = form.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);
                Texts.Add(text != null ? (string)text.GetValue(form) : form.Text);
                closing.Add(form);
                form.BeginInvoke((Action)(() => { if (!form.IsDisposed) form.DialogResult = Answer; closing.Remove(form); }));
            }
        }

        public void Dispose()
        {
            timer.Stop();
            timer.Dispose();
        }
    }
}
