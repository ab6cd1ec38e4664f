/*
 * One button's layout and state, kept as XML attributes so pages of buttons can be saved and
 * reloaded, and copied to and from a live WinForms control. X_Offset and Y_Offset have no
 * attribute, so XmlSerializer writes them as child elements.
 */
using System;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Drawing;

namespace DALIMaps
{
    public class MimicButtons
    {
        [XmlAttribute("Enabled")]
        public bool Enabled;
        [XmlAttribute("ID")]
        public int ID;
        [XmlAttribute("Caption")]   
        public string Caption;
        [XmlAttribute("Type")]
        public int Type;
        [XmlAttribute("Command")]
        public string Command;
        [XmlAttribute("X")]
        public int X;
        [XmlAttribute("Y")]
        public int Y;
        [XmlAttribute("Height")] 
        public int Height;
        [XmlAttribute("Width")]    
        public int Width;
        public int X_Offset;
        public int Y_Offset;

        [XmlAttribute("Visible")]
        public bool  Visible=true;
        // Needed for Xmlserialiser
        public MimicButtons()
        {
			// Y starts at 0, so this always sets 40; when loading, XmlSerializer runs this
			// constructor first and then overwrites Y with the stored value.
			if (Y < 40) Y = 40;
    
        }

        public MimicButtons(int nID)
        {
            ID = nID;
			if (Y < 40) Y = 40;
		}

        /// <summary>
        /// Takes a snapshot of a live control; unlike the other constructors it does not raise Y to
        /// 40.
        /// </summary>
        public MimicButtons(int nID, Control b)
        {
            ID = nID;
            Enabled = b.Enabled;
            X = b.Location.X;
            Y = b.Location.Y;
            Height = b.Height;
            Width = b.Width;
            Visible = b.Visible;
            Caption = b.Text;
        }
        // Copy Button data to control
        public void CopyButton(ref Control b)
        {
                b.Enabled = Enabled;
                b.Location=new Point(X,Y); 
                b.Width = Width;
                b.Height=Height;
                b.Visible=Visible;
                b.Text = Caption;
        }

        // Clean up before we load
        public void Clean()
        {
            // Resets to a hidden, disabled 75 by 30 button at (50, 50) with no caption; ID is
            // kept.
            Enabled = false;
            X = 50;
            Y = 50;
            Height=30;
            Width=75;
            Visible=false;
            Caption = string.Empty;
        }
        public void SetDefault()
        {
            // Makes the button visible and enabled with a default caption, but leaves its position
            // unchanged.
            Enabled = true;
            Height = 30;
            Width = 75;
            Visible = true;
            Caption = "Button";
        }

	}
}
