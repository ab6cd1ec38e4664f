// Stand-in for the third party's TransBox control, which isn't on this machine: a control with a
// transparent background that draws its Image (the logo in the corner of 001's main window).
using System.Drawing;
using System.Windows.Forms;

namespace TransBox
{
	public class TransBox : Control
	{
		private Image m_Image;

		public TransBox()
		{
			SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint, true);
			BackColor = Color.Transparent;
		}

		public Image Image
		{
			get { return m_Image; }
			set { m_Image = value; Invalidate(); }
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			if (m_Image != null)
			{
				e.Graphics.DrawImage(m_Image, 0, 0, m_Image.Width, m_Image.Height);
			}
		}
	}
}
