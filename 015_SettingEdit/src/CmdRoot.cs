/*
 * Base for every command type: a subclass fills the value list, reports its position in the type
 * list, and converts between a list position and the byte sent. The defaults here return 0, an
 * empty string, or the byte unchanged as the position.
 */
using System.Windows.Forms;

namespace SettingEdit
{
    class CmdRoot
    {
        /// <summary>
        /// Set by PrimeCBO or SetCombo; Extract in each subclass reads SelectedIndex from it.
        /// </summary>
        internal ComboBox m_cbo = null;
 
        public CmdRoot()
        {
        }

        public void SetCombo(ComboBox cbo)
        {
            m_cbo = cbo;
        }
        public virtual byte GetIndex()
        {
            return 0;
        }
        public virtual void PrimeCBO(ComboBox cbo)
        { }
        public virtual byte Extract()
        {
            byte bytReturn = 0;
            return bytReturn;
        }
        public virtual string ExtractString()
        {
            string strReturn = string.Empty;

            return strReturn;
        }
        public virtual int SetValue(byte btCmd)
        {
            int nReturn = btCmd;

            return nReturn; 
        }

    }
}
