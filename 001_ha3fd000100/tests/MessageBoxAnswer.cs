using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;

namespace ha3fd000_1_00.Tests
{
    /// <summary>
    /// Answers the next message box that the code under test shows on this thread: records its
    /// text and caption, then closes it with the given result.
    /// </summary>
    internal sealed class MessageBoxAnswer : IDisposable
    {
        private readonly Timer m_timer = new Timer { Interval = 50 };
        public List<string> Texts { get; } = new List<string>();
        public List<string> Captions { get; } = new List<string>();

        public MessageBoxAnswer(DialogResult answer)
        {
            m_timer.Tick += (s, e) =>
            {
                var open = new List<Form>();
                foreach (Form f in Application.OpenForms)
                    open.Add(f);
                foreach (Form f in open)
                {
                    FieldInfo text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
                    if (text == null)
                        continue;
                    Texts.Add((string)text.GetValue(f));
                    Captions.Add(f.Text);
                    f.DialogResult = answer;
                }
            };
            m_timer.Start();
        }

        public void Dispose()
        {
            m_timer.Dispose();
        }
    }
}
