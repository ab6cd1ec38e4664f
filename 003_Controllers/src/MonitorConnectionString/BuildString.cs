/*
 * A dlgBase dialog over a SqlConnectionStringBuilder. Setting ConnectionString parses the string
 * into the four fields and remembers its rebuilt form. Reading it writes the fields back into that
 * same builder, so other keywords in the given string are kept. Modified compares the rebuilt
 * string with the remembered one.
 */
using System.Data.SqlClient;
using System.Windows.Forms;

namespace MonitorConnectionString
{
    /// <summary>
    /// Builds the connection string of the DALIBuildings database from its server, database,
    /// user and password. ShowDialog is true for OK; Modified tells whether the string changed.
    /// </summary>
    public class BuildString : Controllers.dlgBase
    {
        private TextBox txtServer;
        private TextBox txtDatabase;
        private TextBox txtUser;
        private TextBox txtPassword;
        private SqlConnectionStringBuilder m_Builder = new SqlConnectionStringBuilder();
        /// <summary>
        /// Holds the builder's normalised form, so a string differing from the input only in
        /// spacing or keyword order does not count as modified.
        /// </summary>
        private string m_Original = string.Empty;

        public BuildString()
        {
            Text = "Database connection";
            txtServer = AddRow("Server:", new TextBox());
            txtDatabase = AddRow("Database:", new TextBox());
            txtUser = AddRow("User:", new TextBox());
            txtPassword = AddRow("Password:", new TextBox { UseSystemPasswordChar = true });
            AddButtons();
        }

        public string ConnectionString
        {
            get
            {
                m_Builder.DataSource = txtServer.Text.Trim();
                m_Builder.InitialCatalog = txtDatabase.Text.Trim();
                m_Builder.UserID = txtUser.Text.Trim();
                // The password is taken untrimmed, so leading or trailing spaces stay part of it.
                m_Builder.Password = txtPassword.Text;
                return m_Builder.ConnectionString;
            }
            set
            {
                // A null value parses as an empty string, leaving all four fields blank.
                m_Builder = new SqlConnectionStringBuilder(value ?? string.Empty);
                m_Original = m_Builder.ConnectionString;
                txtServer.Text = m_Builder.DataSource;
                txtDatabase.Text = m_Builder.InitialCatalog;
                txtUser.Text = m_Builder.UserID;
                txtPassword.Text = m_Builder.Password;
            }
        }

        public bool Modified
        {
            get { return ConnectionString != m_Original; }
        }

        /// <summary>
        /// Declared with new, so it hides Form.ShowDialog only when called through a BuildString
        /// reference.
        /// </summary>
        public new bool ShowDialog()
        {
            return base.ShowDialog() == DialogResult.OK;
        }
    }
}
