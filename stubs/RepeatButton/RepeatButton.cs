// Stand-in for the outside RepeatButton control, which isn't on this machine: a button that
// raises Click when pressed and again every Interval milliseconds while the left mouse button
// stays down on it.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace RepeatButton
{
    public class RepeatButton : Button
    {
        private readonly Timer m_Timer = new Timer();
        private bool m_Repeated;

        public RepeatButton()
        {
            m_Timer.Tick += (s, e) => { m_Repeated = true; base.OnClick(EventArgs.Empty); };
        }

        /// <summary>Milliseconds between repeated clicks while the button is held.</summary>
        [DefaultValue(100)]
        public int Interval
        {
            get { return m_Timer.Interval; }
            set { m_Timer.Interval = value; }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button != MouseButtons.Left) return;
            m_Repeated = false;
            m_Timer.Start();
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            m_Timer.Stop();
            base.OnMouseUp(e);
        }

        protected override void OnClick(EventArgs e)
        {
            // The release after repeats doesn't click once more.
            if (!m_Repeated) base.OnClick(e);
            m_Repeated = false;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) m_Timer.Dispose();
            base.Dispose(disposing);
        }
    }
}
