/*
 * Tracks the set of WinForms buttons currently selected on a page, in order, and lets callers
 * enumerate it. Index 0 counts as the current selection: SetSelected moves a button there and
 * SetSingleButton makes it the only entry, while Add and AddIfNotContained append at the end.
 * Button IDs are read from each Button's Tag, which must hold a boxed int.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Collections;
namespace DALIMaps
{
    class SelectedButtons : IEnumerable
    {
        private ArrayList m_ButtonSelecteds = new ArrayList();

        // Return the last selected button
        public Button GetSelected()
        {
            // Returns null when nothing is selected.
            Button _mButton = null;

            if (m_ButtonSelecteds.Count > 0)
            {
                _mButton = (Button)m_ButtonSelecteds[0];
            }
            return _mButton;
        }
        public int GetSelectedID()
        {
            Button _mButton = null;
            // Returns -1 when nothing is selected.
            int _nSelectedID = -1;

            if (m_ButtonSelecteds.Count > 0)
            {
                _mButton = (Button)m_ButtonSelecteds[0];
                // Tag must be a boxed int, or this cast throws.
                _nSelectedID = (int)_mButton.Tag;
            }
            return _nSelectedID;
        }

        public ArrayList Clone(ArrayList Host)
        {
            ArrayList temp = new ArrayList();

            return temp;
        }

        public ArrayList GetArray()
        {
            // Returns the live list, so changes made by the caller change the selection itself.
            return m_ButtonSelecteds;
        }
        // Set the button to the front of the array (last selected)
        public void SetSelected(Button mButton)
        {
            Button _mButton = null;
            int _n = m_ButtonSelecteds.IndexOf(mButton);
            // A button not already in the list is left out; this only reorders.
            if (_n > -1)
            {
                _mButton = (Button)m_ButtonSelecteds[_n];
                m_ButtonSelecteds.RemoveAt(_n);
                m_ButtonSelecteds.Insert(0, _mButton);
            }
        }

        public void SetSingleButton(Button ButtonSelected)
        {
            m_ButtonSelecteds.Clear();
            m_ButtonSelecteds.Add(ButtonSelected);
        }

        public bool IsButtonSelected(int nSelected)
        {
            // Matches on the Tag ID, not on the Button object, so any selected button with that ID
            // counts.
            foreach (Button b in m_ButtonSelecteds)
            {
                // Is button selected??
                if (nSelected == (int)b.Tag)
                {
                    return true;
                }
            }
            return false;
        }

        public IEnumerator GetEnumerator()
        {
            foreach (Button _mButton in m_ButtonSelecteds)
            {
                yield return _mButton;
            }
        }

        /// <summary>
        /// Keeps each button at most once; Add below appends even when the button is already
        /// present.
        /// </summary>
        public void AddIfNotContained(Button mButton)
        {
            if (!m_ButtonSelecteds.Contains(mButton))
            {
                m_ButtonSelecteds.Add(mButton);
            }
        }
        public void RemoveIfContained(Button mButton)
        {
            if (m_ButtonSelecteds.Contains(mButton))
            {
                m_ButtonSelecteds.Remove(mButton);
            }
        }
        public void Clear()
        {
            m_ButtonSelecteds.Clear();
        }
        public bool Contains(Button mButton)
        {
            return m_ButtonSelecteds.Contains(mButton);
        }

        public int Count()
        {
            return m_ButtonSelecteds.Count;
        }
        public void Add(Button mButton)
        {
            m_ButtonSelecteds.Add(mButton);
        }
        public void Remove(Button mButton)
        {
            m_ButtonSelecteds.Remove(mButton);
        }

        public Button GetButton(int nIndex)
        {
            Button _mButton = null;
            // Returns null for an index past the end.
            if (nIndex < m_ButtonSelecteds.Count)
            {
                _mButton = (Button)m_ButtonSelecteds[nIndex];
            }
            return _mButton;
        }
    }
}
