/*
 * Holds the project's pages for XML save and load. PageHome starts with 100 pages numbered 1 to
 * 100, each Page starts with 20 buttons and 7 keypad keys, and every collection is stored in an
 * ArrayList exposed to XmlSerializer as an array property that copies on get and replaces the
 * whole list on set. The last PageHome constructed becomes the shared Instance, so loading a file
 * through XmlSerializer replaces the instance that was in use.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Collections;
using System.Drawing;

namespace DALIMaps
{
    // All code should work off this file

    // The Containing unit
    [XmlRoot("Pages")]
    public class PageHome
    {
        private static PageHome _Instance;

        /// <summary>
        /// Holds Page objects; the Pages property is the only way the serializer reaches them.
        /// </summary>
        private ArrayList listPages;
        public enum DALIMaps_ProjectType
        {
            ProjectTypeComputer = 0,
            ProjectTypeLDC35 = 1,
            ProjectTypeLCD470 = 2

        };
        /// <summary>
        /// XmlSerializer reads only public members, so these three values are saved through the
        /// public properties below, as elements rather than attributes.
        /// </summary>
        [XmlAttribute("Offset")]   
        private int m_Offset;
        [XmlAttribute("ScreenTimeout")]
        private int m_ScreenTimeout = 2 ;

        [XmlAttribute("ProjectType")]
        private DALIMaps_ProjectType m_ProjectType = DALIMaps_ProjectType.ProjectTypeLDC35;

        // Singleton interface
        public static PageHome Instance
        {
            get
            {
                // Null until the first PageHome is created.
                return _Instance;
            }

        }

      // For backwards compatibility bodge
        public PageHome.DALIMaps_ProjectType ProjectType
        {
            get
            {
                return m_ProjectType;
            }
            set
            {
                m_ProjectType = value;
            }
        }

		public int Offset
        {
            get
            {
                return m_Offset;
            }
            set
            {
                m_Offset = value;
            }
        }
        public int ScreenTimeout
        {
            get
            {
                return m_ScreenTimeout;
            }
            set
            {
                m_ScreenTimeout = value;
            }
        }
        public PageHome()
        {
            listPages = new ArrayList();
           for(int a=0;a<100;a++)
           {
               Page mPage = new Page();
               mPage.ID = a+1;
               AddPage(mPage);
           }
           // Set last, so Instance never refers to a PageHome whose page list is still empty.
           _Instance = this;
        }

        [XmlElement("Pages")]
        public Page[] Pages
        {
            get
            {
                // Copy back data
                Page[] mPages = new Page[listPages.Count];
                // Returns a new array on each read, so changing its elements changes the pages but
                // replacing an array slot does not.
                listPages.CopyTo(mPages); 
                return mPages; 
            }
            set 
            { 
                // A null array is ignored and the current pages are kept; any other array fully
                // replaces them, so a loaded file may hold more or fewer than 100 pages.
                if (value == null )
                    return;
                Page[] mPages = (Page[])value;
                
                listPages.Clear();

                foreach( Page  b in mPages)
                 {
                     listPages.Add(b);
                 }
            } 
        }

        // Add a page at the end of the arraylist
        public int AddPage(Page item)
        {
            return listPages.Add(item);
        }
        // Clear the page settings apart from ID and array ID
        public void Clean(int X, int Y)
        {
            foreach (Page a in listPages)
            {
                a.ClearPage(X, Y);
            }
        }
        // Return the page name
        public string GetPageName(int pageNo)
        {
            // pageNo is a zero-based index, so page 0 is the page whose ID is 1; an index past the
            // end gives an empty name.
            if (Pages.Length > pageNo)
            {
                Page mPage = Pages[pageNo];

                return mPage.Caption;
            }
            return string.Empty;

        }
    }




    // Each page is represented by one of these
    public class Page
    {

        /// <summary>
        /// Number of mimic buttons each page holds, and the range that EnableNextButton and
        /// GetButton work over.
        /// </summary>
        public const int Max_Buttons = 20;
        /// <summary>
        /// Number of keypad keys each page holds.
        /// </summary>
        public const int FIXED_BUTTON_COUNT = 7;

        // One element of the Page Array
        [XmlAttribute("ID")]
        public int ID;
        [XmlAttribute("Image")]
        public string Image;
        [XmlAttribute("Caption")]
        public string Caption;
        [XmlAttribute("Zoom")]
        public bool Zoom;
        [XmlAttribute("Control")]
        public bool Control;
        [XmlAttribute("Titlebar")]
        public bool Titlebar;
        [XmlAttribute("Width")]
        public int Width;
        [XmlAttribute("Height")]
        public int Height;
        [XmlAttribute("ZoomWidth")]
        public int ZoomWidth;
        [XmlAttribute("ZoomHeight")]
        public int ZoomHeight;


        private ArrayList listButtons;
        private ArrayList listKeys;



        public Page()
        {
            // Buttons
            listButtons = new ArrayList();
            // Define new buttons and add to graphical array
            for (int a = 0; a < Max_Buttons; a++)
            {
                MimicButtons mMButton = new MimicButtons(a);
                AddButton(mMButton);
            }

            // Keypad Buttons
            listKeys = new System.Collections.ArrayList();
            for (int a = 0; a < FIXED_BUTTON_COUNT; a++)
            {
                MimicButtons mMButton = new MimicButtons(a);
                listKeys.Add(mMButton);
            }
            // The fields are still 0 here, so every new page gets 550 by 375.
            if (Width == 0) Width = 550;
            if (Height == 0) Height = 375;
            Zoom = false;
            Titlebar = true;
            Control = true;
            Caption = string.Empty;
            Image = string.Empty;

        }

        public void ClearPage(int X, int Y)
        {
            // Width and height are set from the arguments, while ID and the buttons' IDs stay as
            // they are.
            Width = X;
            Height = Y;
            Caption = string.Empty;
            Zoom = false;
            Titlebar = true;
            Control = true;
            Image = string.Empty;
            Caption = string.Empty;
            // Clean up memory
            Clean();
        }

        [XmlElement("Buttons")]
        public MimicButtons[] Buttons
        {
            get
            {
                // Copy back data
                MimicButtons[] mB = new MimicButtons[listButtons.Count];
                listButtons.CopyTo(mB); 
                return mB; 
            }
            set 
            {
                // As with Pages, null keeps the current buttons and any other array replaces them
                // all.
                if (value == null )
                    return;
                MimicButtons[] mB = (MimicButtons[])value;
                
                listButtons.Clear();

               foreach( MimicButtons  b in mB)
                {
                    listButtons.Add(b);
                }
            } 
        }

        [XmlElement("Keys")]
        public MimicButtons[] Keys
        {
            get
            {
                // Copy back data
                MimicButtons[] mK = new MimicButtons[listKeys.Count];
                listKeys.CopyTo(mK);
                return mK;
            }
            set
            {
                if (value == null)
                    return;
                MimicButtons[] mK = (MimicButtons[])value;
                listKeys.Clear();

                foreach (MimicButtons b in mK)
                {
                    listKeys.Add(b);
                }
            }
        }
        // Clean up memory
        public void Clean()
        {
            foreach (MimicButtons mMButton in listButtons)
            {
                mMButton.Clean();
            }
            foreach (MimicButtons mMButton in listKeys)
            {
                mMButton.Clean();
            }
        }
        // Add your user input required items
        public int AddButton(MimicButtons item)
        {
            return listButtons.Add(item);
        }
        public int EnableNextButton()
        {
            // Scans the first Max_Buttons entries by index, so the list must hold at least 20
            // buttons or this throws.
            for (int _n = 0; _n < Page.Max_Buttons; _n++)
            {
                MimicButtons _mb = (MimicButtons)listButtons[_n];
                if (!_mb.Enabled)
                {
                    return _n;
                }
            }
            // all buttons already enabled
            return (Page.Max_Buttons + 1);
        }
        // Determine the next free button and return it
        public MimicButtons GetNextButton()
        {
            // Despite its name this only finds the first disabled button; it does not enable it,
            // and it returns null when all 20 are enabled.
            int _n = EnableNextButton();
            return GetButton(_n);
        }

        public MimicButtons GetButton(int nButton)
        {

            // Indexes of 20 or more give null instead of throwing.
            if (nButton >= Max_Buttons) 
                return null; 
            // Return the required button
            return (MimicButtons)listButtons[nButton];
        }

        public void DisableAllButtons()
        {
            foreach (MimicButtons b in listButtons)
            {
                b.Enabled = false;
            }

        }


    }
}
