// Stand-in for Gizmox.WebGUI.Forms.Control. Every stand-in control derives from its
// System.Windows.Forms namesake, so the common Gizmox base is an interface that they all
// implement: code that holds a Control (Styler, the extensions, WarningOnDirty) sees the Gizmox
// members, and the WinForms ones that it calls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Gizmox.WebGUI.Common.Interfaces;
using SWF = System.Windows.Forms;

namespace Gizmox.WebGUI.Forms
{
    public interface Control : IDisposable
    {
        string Name { get; set; }
        int Width { get; set; }
        bool Enabled { get; set; }
        bool HasChildren { get; }
        /// <summary>The Gizmox children: WinForms parts inside a control (a grid's scroll bars) are left out.</summary>
        ControlCollection Controls { get; }
        /// <summary>Space-separated template (style) names.</summary>
        string CustomTemplate { get; set; }
        IContext Context { get; }
        /// <summary>The form that holds the control (the form itself for a form), or null.</summary>
        Form Form { get; }
        event EventHandler Click;
        event EventHandler TextChanged;
        void Update();
        void Hide();
        bool Focus();

        /// <summary>
        /// The Gizmox controls among a control's children; each enumeration lists them as they are
        /// when it starts, so a loop may remove or dispose them.
        /// </summary>
        public sealed class ControlCollection : IEnumerable<Control>
        {
            private readonly SWF.Control.ControlCollection inner;

            public ControlCollection(SWF.Control.ControlCollection inner)
            {
                this.inner = inner;
            }

            public IEnumerator<Control> GetEnumerator() => inner.OfType<Control>().ToList().GetEnumerator();

            IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        }
    }
}
