/*
 * Static helpers that move or resize one WinForms control to match another control or its parent's
 * client area. In each helper the first argument is only read and the second is changed, and
 * nothing is kept between calls.
 */
using System.Drawing;
using System.Windows.Forms;

namespace DALIMaps
{
  public class UI
	{
		public UI()
		{
		}

		public class Align
		{
      // Not very intuitive, when aligning left edges, 
      // the new value comes from the control as the other is
      // the key

			public static void Lefts(Control control1, Control control2)
			{
				control2.Left = control1.Left;
			}
			public static void Centers(Control control1, Control control2)
			{
				// Integer division rounds the midpoint down: Left 10 and Width 25 give 22, and a
				// control2 of Width 9 then gets Left 22 - 4 = 18, so odd widths can land a pixel
				// off.
				int c = control1.Left + control1.Width / 2;
				control2.Left = c - control2.Width / 2;
			}
			public static void Rights(Control control1, Control control2)
			{
				// Lines up the right edges: Left 10 and Width 50 give 60, so a control2 of Width
				// 20 gets Left 40.
				int c = control1.Left + control1.Width;
				control2.Left = c - control2.Width;
			}
			public static void Tops(Control control1, Control control2)
			{
				control2.Top = control1.Top;
			}
			public static void Middles(Control control1, Control control2)
			{
				int c = control1.Top + control1.Height / 2;
				control2.Top = c - control2.Height / 2;
			}
			public static void Bottoms(Control control1, Control control2)
			{
				int c = control1.Top + control1.Height;
				control2.Top = c - control2.Height;
			}
		}

		public class MakeSameSize
		{
			public static void Width(Control control1, Control control2)
			{
				control2.Width = control1.Width;
			}
			public static void Height(Control control1, Control control2)
			{
				control2.Height = control1.Height;
			}
			public static void Both(Control control1, Control control2)
			{
				control2.Width = control1.Width;
				control2.Height = control1.Height;
			}
		}

    public class CenterInForm
    {
      public static void Horizontally(Control parent, Control control)
      {
        // The client rectangle is measured from the parent's own client origin, which is where a
        // child control's Left is counted from.
        Rectangle area = parent.ClientRectangle;
        control.Left = area.Width/2 - control.Width/2;
      }
      public static void Vertically(Control parent, Control control)
      {
        Rectangle area = parent.ClientRectangle;
        // A control taller than the client area gets a negative Top, so it overhangs both edges
        // equally.
        control.Top = area.Height/2 - control.Height/2;
      }
    }
	}
}
