// Stand-in for the outside control library's NumericTextBox (UtilityLibrary.WinControls), which
// isn't on this machine: a text box that takes digits only.
using System.Windows.Forms;

namespace UtilityLibrary.WinControls
{
    public class NumericTextBox : TextBox
    {
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            if (!char.IsDigit(e.KeyChar) && !char.IsControl(e.KeyChar)) e.Handled = true;
            base.OnKeyPress(e);
        }
    }
}
