// Stand-in for the Windows CE soft keyboard (Microsoft.WindowsCE.Forms.InputPanel), which cannot be
// had here. It keeps Enabled and raises EnabledChanged as the real one does; Bounds is where the
// keyboard would be, across the bottom quarter of the screen. Only the members that pTasks calls are
// written.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Microsoft.WindowsCE.Forms
{
    public class InputPanel : Component
    {
        private bool enabled;

        public InputPanel(IContainer container)
        {
            container.Add(this);
        }

        public event EventHandler EnabledChanged;

        public bool Enabled
        {
            get { return enabled; }
            set
            {
                if (enabled == value)
                    return;
                enabled = value;
                if (EnabledChanged != null)
                    EnabledChanged(this, EventArgs.Empty);
            }
        }

        public Rectangle Bounds
        {
            get
            {
                Rectangle screen = Screen.PrimaryScreen.Bounds;
                return new Rectangle(0, screen.Height - screen.Height / 4, screen.Width, screen.Height / 4);
            }
        }
    }
}
