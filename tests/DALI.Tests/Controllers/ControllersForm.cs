using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Dali.Data;
using DALI.Tests.Support;
using DALIScheduler;
using frmMain = Controllers.frmMain;

namespace DALI.Tests.Controllers
{
    /// <summary>
    /// The program's window over a new database holding two sites: site 1 with controller 1
    /// (level 21, 127.0.0.2: GA01 Entrance, GA02 Corridor, GB01 Car park), controller 2 (level 22,
    /// 127.0.0.3: GA01 Office lights) and controller 5 (level 22, no groups); site 2 with
    /// controller 3 (level 20: GA05 Racks). Controller 1 has a timer, a sequence and a holiday.
    /// The window is made as Main makes it, and shown.
    /// </summary>
    public sealed class ControllersForm : IDisposable
    {
        const BindingFlags Any = BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public;

        public readonly DaliDatabase Database = new DaliDatabase();
        public frmMain Form;

        public ControllersForm(bool open = true)
        {
            Seed(new DALIBuildings(Database.ConnectionString));
            if (open)
                Open();
        }

        public void Open()
        {
            Form = new frmMain();
            Form.Show();
            Application.DoEvents();
        }

        static void Seed(DALIBuildings db)
        {
            db.ControllerInfo.InsertAllOnSubmit(new[]
            {
                Controller(1, 1, 21, "Main hall", "Ground", "Hall"),
                Controller(1, 2, 22, "Offices", "First", "Office"),
                Controller(1, 5, 22, "Store room", "First", "Store"),
                Controller(2, 3, 20, "Warehouse", "Ground", "Depot")
            });
            db.Group.InsertAllOnSubmit(new[]
            {
                new Group { SiteId = 1, ControllerId = 1, Id = 1, Code = "GA01", Description = "Entrance" },
                new Group { SiteId = 1, ControllerId = 1, Id = 2, Code = "GA02", Description = "Corridor" },
                new Group { SiteId = 1, ControllerId = 1, Id = 65, Code = "GB01", Description = "Car park" },
                new Group { SiteId = 1, ControllerId = 2, Id = 1, Code = "GA01", Description = "Office lights" },
                new Group { SiteId = 2, ControllerId = 3, Id = 5, Code = "GA05", Description = "Racks" }
            });
            db.Timer.InsertOnSubmit(new Dali.Data.Timer { SiteId = 1, ControllerId = 1, Id = 1, Code = "TM01", Description = "Night", Enabled = true, Suspended = false, StartDate = new DateTime(2024, 5, 6), Duration = 0, Frequency = 2, Mask = 127, Style = 1, StartTime = 1320, EndTime = 360, Interval = 0 });
            db.Sequence.InsertOnSubmit(new Sequence { SiteId = 1, ControllerId = 1, Id = 1, Code = "SQ01", Description = "Evening", Enabled = true, Steps = "GA01:80" });
            db.Holiday.InsertOnSubmit(new Holiday { SiteId = 1, ControllerId = 1, Id = 1, Code = "HOL01", Description = "Christmas", Enabled = true, StartDate = new DateTime(2000, 12, 25), Duration = 3 });
            db.SubmitChanges();
        }

        static ControllerInfo Controller(int site, int id, int level, string description, string location, string line)
        {
            return new ControllerInfo
            {
                SiteId = site, ControllerId = id, BuildingLevel = level, Description = description, Location = location, Address = "Block " + site,
                LineA = line + " A", LineB = line + " B", IPAddress = "127.0.0." + (id + 1), SubnetMask = "255.0.0.0", Controllerdb = "ctrl" + id + ".mdb"
            };
        }

        public T Get<T>(string field)
        {
            return (T)typeof(frmMain).GetField(field, Any).GetValue(Form);
        }

        public object Call(string method, params object[] args)
        {
            try
            {
                return typeof(frmMain).GetMethods(Any).Single(m => m.Name == method && m.GetParameters().Length == args.Length).Invoke(Form, args);
            }
            catch (TargetInvocationException e)
            {
                throw e.InnerException;
            }
        }

        /// <summary>Runs a handler the designer code wires to a click.</summary>
        public void Click(string handler)
        {
            Call(handler, Form, EventArgs.Empty);
        }

        public TreeView Tree { get { return Get<TreeView>("tvwGateways"); } }
        public ListView Controllers { get { return Get<ListView>("lvwGateways"); } }
        public ListView Groups { get { return Get<ListView>("lvwGroups"); } }
        public string Status { get { return Get<ToolStripStatusLabel>("toolStripStatusMainLabel").Text; } }

        /// <summary>Brings the tab of the group list to the front.</summary>
        public void ShowGroups()
        {
            Get<TabControl>("tabViews").SelectedIndex = 1;
            Application.DoEvents();
        }

        /// <summary>The node at a path of node texts from a site's node.</summary>
        public TreeNode Node(params string[] path)
        {
            TreeNodeCollection nodes = Tree.Nodes;
            TreeNode node = null;
            foreach (string text in path)
            {
                node = nodes.Cast<TreeNode>().Single(n => n.Text == text);
                nodes = node.Nodes;
            }
            return node;
        }

        public void Select(params string[] path)
        {
            Tree.SelectedNode = Node(path);
            Application.DoEvents();
        }

        /// <summary>A right click on a node, as the tree's context menu opens.</summary>
        public void RightClick(params string[] path)
        {
            TreeNode node = Node(path);
            node.EnsureVisible();
            Application.DoEvents();
            Call("tvwGateways_MouseUp", Tree, new MouseEventArgs(MouseButtons.Right, 1, node.Bounds.X + 2, node.Bounds.Y + 2, 0));
            Form.Get<ContextMenuStrip>("cmenuTree").Close();
        }

        /// <summary>Selects and focuses the row whose column holds the text.</summary>
        public ListViewItem Row(ListView list, int column, string text)
        {
            ListViewItem item = list.Items.Cast<ListViewItem>().First(i => i.SubItems[column].Text == text);
            list.SelectedItems.Clear();
            item.Selected = true;
            item.Focused = true;
            Application.DoEvents();
            return item;
        }

        public static List<string> Column(ListView list, int column)
        {
            return list.Items.Cast<ListViewItem>().Select(i => i.SubItems[column].Text).ToList();
        }

        public void Dispose()
        {
            if (Form != null)
                Form.Dispose();
            LinqSupport.m_ConnectionString = string.Empty;
            Database.Dispose();
        }
    }

    static class FormExtensions
    {
        /// <summary>A field of the form's class or of a class it derives from.</summary>
        public static T Get<T>(this Form form, string field)
        {
            for (Type type = form.GetType(); ; type = type.BaseType)
            {
                FieldInfo info = type.GetField(field, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public);
                if (info != null)
                    return (T)info.GetValue(form);
            }
        }
    }

    /// <summary>
    /// Answers, in turn, the dialogs and message boxes that a call opens: each answer takes the
    /// next modal window. Message boxes are kept in Messages as "caption: text".
    /// </summary>
    public sealed class Dialogs : IDisposable
    {
        readonly System.Windows.Forms.Timer m_Timer = new System.Windows.Forms.Timer { Interval = 50 };
        readonly Queue<Action<Form>> m_Answers;
        readonly HashSet<Form> m_Answered = new HashSet<Form>();
        public readonly List<string> Messages = new List<string>();

        public Dialogs(params Action<Form>[] answers)
        {
            m_Answers = new Queue<Action<Form>>(answers);
            m_Timer.Tick += delegate { Answer(); };
            m_Timer.Start();
        }

        void Answer()
        {
            Form open = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible && !m_Answered.Contains(f));
            if (open == null || m_Answers.Count == 0)
                return;
            m_Answered.Add(open);
            FieldInfo text = open.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);
            if (text != null)
                Messages.Add(open.Text + ": " + text.GetValue(open));
            m_Answers.Dequeue()(open);
        }

        public int Left { get { return m_Answers.Count; } }

        /// <summary>Closes the window with this result (a message box's button).</summary>
        public static Action<Form> Press(DialogResult result)
        {
            return f => f.DialogResult = result;
        }

        /// <summary>Fills a dialog of this type and closes it with OK.</summary>
        public static Action<Form> Ok<T>(Action<T> fill) where T : Form
        {
            return f =>
            {
                fill((T)f);
                f.Get<Button>("cmdOK").PerformClick();
            };
        }

        public void Dispose()
        {
            m_Timer.Dispose();
        }
    }
}
