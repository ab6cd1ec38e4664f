// Stand-in for the outside wizard library (UtilityLibrary.Wizards), which isn't on this machine:
// a wizard frame that shows one page of Pages at a time, with a header (title, description,
// image), and Help / Back / Next / Finish / Cancel buttons that raise the events the host handles.
// Pages are numbered by their position in Pages. Finish and Cancel only raise their events: the
// host decides whether to close. WizardClosed is raised when the host form has closed.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace UtilityLibrary.Wizards
{
    /// <summary>
    /// Adding a page to Pages runs Attach through the collection's InsertItem, which docks the page
    /// hidden in the body panel and shows it again if it sits at the current PageIndex. Setting
    /// PageIndex shows the chosen page, hides every other one and calls UpdateFrame, which fills
    /// the header from that page and enables Back, Next and Finish by its position; an index
    /// outside Pages is stored but nothing is shown. Back and Next raise their event with the page
    /// being left before PageIndex moves, and do nothing at either end. A page's setters call
    /// Changed, which refreshes the frame only while the page is attached and visible; the welcome
    /// and final pages first copy their texts and image onto their own labels. The host form is
    /// looked up again whenever this control's parent changes, so WizardClosed is tied to the form
    /// found then.
    /// </summary>
    public class WizardForm : UserControl
    {
        public class EventNextArgs : EventArgs
        {
            public EventNextArgs(WizardPageBase currentPage) { CurrentPage = currentPage; }
            /// <summary>The page that is being left.</summary>
            public WizardPageBase CurrentPage { get; private set; }
        }

        public class EventWizardCancelArgs : CancelEventArgs { }

        public class PageCollection : Collection<WizardPageBase>
        {
            private readonly WizardForm m_Wizard;
            internal PageCollection(WizardForm wizard) { m_Wizard = wizard; }

            public void AddRange(WizardPageBase[] pages)
            {
                foreach (WizardPageBase page in pages) Add(page);
            }

            protected override void InsertItem(int index, WizardPageBase page)
            {
                base.InsertItem(index, page);
                m_Wizard.Attach(page);
            }
        }

        public event EventHandler<EventNextArgs> Next;
        public event EventHandler<EventNextArgs> Back;
        public event EventHandler<EventNextArgs> Finish;
        public event EventHandler<EventWizardCancelArgs> Cancel;
        public event EventHandler Help;
        public event EventHandler WizardClosed;

        private readonly Panel m_Header = new Panel();
        private readonly Label m_Title = new Label();
        private readonly Label m_Description = new Label();
        private readonly PictureBox m_Image = new PictureBox();
        private readonly Panel m_Body = new Panel();
        private readonly Button m_Help = new Button();
        private readonly Button m_Back = new Button();
        private readonly Button m_Next = new Button();
        private readonly Button m_Finish = new Button();
        private readonly Button m_Cancel = new Button();
        private readonly PageCollection m_Pages;
        private int m_PageIndex = -1;
        private Form m_Host;

        public WizardForm()
        {
            m_Pages = new PageCollection(this);
            // Sizes come before anchored children, so the anchors keep their distances.
            Size = new Size(700, 500);
            m_Body.Dock = DockStyle.Fill;
            m_Header.Dock = DockStyle.Top;
            m_Header.Size = new Size(700, 64);
            m_Header.BackColor = Color.White;
            m_Title.SetBounds(16, 8, 620, 20);
            m_Title.Font = new Font(Font, FontStyle.Bold);
            m_Description.SetBounds(32, 30, 604, 32);
            m_Title.Anchor = m_Description.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            m_Image.SetBounds(644, 8, 48, 48);
            m_Image.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            m_Image.SizeMode = PictureBoxSizeMode.StretchImage;
            m_Header.Controls.AddRange(new Control[] { m_Title, m_Description, m_Image });
            var buttons = new Panel { Size = new Size(700, 47), Dock = DockStyle.Bottom };
            buttons.Controls.Add(new Label { Dock = DockStyle.Top, Height = 2, BorderStyle = BorderStyle.Fixed3D });
            AddButton(buttons, m_Help, "butHelp", "&Help", 8, AnchorStyles.Left, (s, e) => Help?.Invoke(this, EventArgs.Empty));
            AddButton(buttons, m_Back, "butBack", "< &Back", 358, AnchorStyles.Right, (s, e) => Step(-1, Back));
            AddButton(buttons, m_Next, "butNext", "&Next >", 436, AnchorStyles.Right, (s, e) => Step(1, Next));
            AddButton(buttons, m_Finish, "butFinish", "&Finish", 524, AnchorStyles.Right,
                (s, e) => Finish?.Invoke(this, new EventNextArgs(CurrentPage)));
            AddButton(buttons, m_Cancel, "butCancel", "Cancel", 612, AnchorStyles.Right, (s, e) => OnCancel());
            Controls.Add(m_Body);
            Controls.Add(m_Header);
            Controls.Add(buttons);
        }

        private static void AddButton(Panel bar, Button button, string name, string text, int left, AnchorStyles side, EventHandler click)
        {
            button.Name = name;
            button.Text = text;
            button.SetBounds(left, 14, 75, 23);
            button.Anchor = AnchorStyles.Top | side;
            button.Click += click;
            bar.Controls.Add(button);
        }

        public PageCollection Pages { get { return m_Pages; } }

        [DefaultValue(true)]
        public bool ShowCancelConfirm { get; set; } = true;

        /// <summary>The position in Pages of the page shown.</summary>
        public int PageIndex
        {
            get { return m_PageIndex; }
            set
            {
                m_PageIndex = value;
                if (value < 0 || value >= m_Pages.Count) return;
                WizardPageBase page = m_Pages[value];
                page.Visible = true;
                page.BringToFront();
                // Focus moves into the new page (onto the page itself when none of its controls
                // is enabled, else onto the buttons), so the old page gets Leave and the new one Enter.
                if (!page.SelectNextControl(null, true, true, true, true))
                {
                    page.Select();
                    if (ActiveControl != page)
                        (m_Next.Enabled ? m_Next : m_Cancel).Select();
                }
                foreach (WizardPageBase other in m_Pages)
                    if (other != page) other.Visible = false;
                UpdateFrame();
            }
        }

        private WizardPageBase CurrentPage
        {
            get { return m_PageIndex >= 0 && m_PageIndex < m_Pages.Count ? m_Pages[m_PageIndex] : null; }
        }

        private void Attach(WizardPageBase page)
        {
            page.WizardPageParent = this;
            page.Dock = DockStyle.Fill;
            page.Visible = false;
            m_Body.Controls.Add(page);
            if (CurrentPage == page) PageIndex = m_PageIndex;
        }

        private void Step(int step, EventHandler<EventNextArgs> handler)
        {
            int target = m_PageIndex + step;
            if (target < 0 || target >= m_Pages.Count) return;
            handler?.Invoke(this, new EventNextArgs(CurrentPage));
            PageIndex = target;
        }

        private void OnCancel()
        {
            if (ShowCancelConfirm && MessageBox.Show("Do you want to cancel the wizard?", "Cancel",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes) return;
            Cancel?.Invoke(this, new EventWizardCancelArgs());
        }

        /// <summary>Shows the current page's title, description and image, and sets the buttons.</summary>
        internal void UpdateFrame()
        {
            WizardPageBase page = CurrentPage;
            if (page == null) return;
            m_Header.Visible = !page.FullPage;
            m_Title.Text = page.Title;
            m_Description.Text = page.Description;
            m_Image.Image = page.PageImage;
            m_Help.Enabled = page.HelpAvailable;
            m_Back.Enabled = m_PageIndex > 0;
            m_Next.Enabled = m_PageIndex < m_Pages.Count - 1;
            var final = page as WizardFinalPage;
            m_Finish.Enabled = (final != null && final.FinishPage) || !m_Next.Enabled;
        }

        protected override void OnParentChanged(EventArgs e)
        {
            base.OnParentChanged(e);
            Form host = FindForm();
            if (host == m_Host) return;
            if (m_Host != null) m_Host.FormClosed -= HostClosed;
            m_Host = host;
            if (m_Host != null) m_Host.FormClosed += HostClosed;
        }

        private void HostClosed(object sender, FormClosedEventArgs e)
        {
            WizardClosed?.Invoke(this, EventArgs.Empty);
        }
    }

    /// <summary>A page of the wizard: the host puts its own controls on it.</summary>
    public class WizardPageBase : UserControl
    {
        private string m_Title = "";
        private string m_Description = "";
        private int m_Index;

        public string Title
        {
            get { return m_Title; }
            set { m_Title = value ?? ""; Changed(); }
        }

        public string Description
        {
            get { return m_Description; }
            set { m_Description = value ?? ""; Changed(); }
        }

        /// <summary>The page's position in its wizard's Pages; a page outside Pages keeps the value set.</summary>
        public int Index
        {
            get
            {
                int i = WizardPageParent == null ? -1 : WizardPageParent.Pages.IndexOf(this);
                return i >= 0 ? i : m_Index;
            }
            set { m_Index = value; }
        }

        public bool HelpAvailable { get; set; }
        public int ImageIndex { get; set; } = -1;
        public ImageList ImageList { get; set; }
        public WizardForm WizardPageParent { get; set; }

        internal virtual bool FullPage { get { return false; } }

        internal virtual Image PageImage
        {
            get
            {
                return ImageList != null && ImageIndex >= 0 && ImageIndex < ImageList.Images.Count
                    ? ImageList.Images[ImageIndex] : null;
            }
        }

        protected virtual void Changed()
        {
            if (WizardPageParent != null && Visible) WizardPageParent.UpdateFrame();
        }
    }

    /// <summary>A full page with an image on the left, a large title, two texts and a "don't show" box.</summary>
    public class WizardWelcomePage : WizardPageBase
    {
        private readonly PictureBox m_Side = new PictureBox();
        private readonly Label m_Title = new Label();
        private readonly Label m_Description = new Label();
        private readonly Label m_Description2 = new Label();
        protected readonly CheckBox m_DontShow = new CheckBox();
        private string m_Description2Text = "";

        public WizardWelcomePage()
        {
            BackColor = Color.White;
            Size = new Size(700, 480);
            m_Side.SetBounds(0, 0, 164, 480);
            m_Side.Dock = DockStyle.Left;
            m_Side.SizeMode = PictureBoxSizeMode.CenterImage;
            m_Side.BackColor = Color.SteelBlue;
            m_Title.SetBounds(180, 16, 504, 40);
            m_Title.Font = new Font(FontFamily.GenericSansSerif, 16f, FontStyle.Bold);
            m_Description.SetBounds(180, 64, 504, 48);
            m_Description2.SetBounds(180, 120, 504, 300);
            m_DontShow.Text = "Do not show this page again";
            m_DontShow.SetBounds(180, 444, 300, 24);
            m_DontShow.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            foreach (Label label in new[] { m_Title, m_Description, m_Description2 })
                label.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            m_Description2.Anchor |= AnchorStyles.Bottom;
            Controls.AddRange(new Control[] { m_Title, m_Description, m_Description2, m_DontShow, m_Side });
        }

        public string Description2
        {
            get { return m_Description2Text; }
            set { m_Description2Text = value ?? ""; Changed(); }
        }

        public bool DontShow
        {
            get { return m_DontShow.Checked; }
            set { m_DontShow.Checked = value; }
        }

        internal override bool FullPage { get { return true; } }

        protected override void Changed()
        {
            if (m_Title == null) return;
            m_Title.Text = Title;
            m_Description.Text = Description;
            m_Description2.Text = Description2;
            m_Side.Image = PageImage;
            base.Changed();
        }

        protected override void OnLayout(LayoutEventArgs e)
        {
            // The texts follow the image list and header image that were set after them.
            if (m_Side.Image != PageImage) m_Side.Image = PageImage;
            base.OnLayout(e);
        }
    }

    /// <summary>The closing page: laid out like the welcome page (WelcomePage) or under the header, and offering Finish (FinishPage).</summary>
    public class WizardFinalPage : WizardWelcomePage
    {
        private Image m_HeaderImage;

        public WizardFinalPage()
        {
            m_DontShow.Visible = false;
        }

        public bool FinishPage { get; set; }
        public bool WelcomePage { get; set; }

        public Image HeaderImage
        {
            get { return m_HeaderImage; }
            set { m_HeaderImage = value; Changed(); }
        }

        internal override bool FullPage { get { return WelcomePage; } }

        internal override Image PageImage { get { return m_HeaderImage ?? base.PageImage; } }
    }
}
