using System;
using System.Reflection;
using Gizmox.WebGUI.Forms;

// The controls open on a form, as the screens do (WinForms under Mono needs a display: run the
// tests under xvfb-run). One test at a time: the forms share the UI thread's state.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace MilaLia.Gizmox.Tests
{
    /// <summary>A shown form holding the controls under test; disposing it closes it.</summary>
    internal sealed class Screen : IDisposable
    {
        public readonly Form Form = new Form { Width = 1000, Height = 600 };

        public Screen(params System.Windows.Forms.Control[] controls)
        {
            Form.Controls.AddRange(controls);
            Form.Show();
            System.Windows.Forms.Application.DoEvents();
        }

        public void Dispose()
        {
            Form.Close();
            Form.Dispose();
        }

        /// <summary>A private field of a screen (its designer's controls).</summary>
        public static T Field<T>(object owner, string name)
        {
            for (var type = owner.GetType(); type != null; type = type.BaseType)
            {
                var field = type.GetField(name, BindingFlags.Instance | BindingFlags.NonPublic);
                if (field != null) return (T)field.GetValue(owner);
            }
            throw new MissingFieldException(owner.GetType().Name, name);
        }
    }
}
