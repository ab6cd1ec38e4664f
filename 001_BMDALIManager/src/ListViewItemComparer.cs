using System;
using System.Collections;
using System.Windows.Forms;

namespace BMDALI_Manager
{
	/// <summary>
	/// Sorts the controller list by the text of one column (lvModules_ColumnClick).
	/// </summary>
	public class ListViewItemComparer : IComparer
	{
		private int col;

		public ListViewItemComparer(int column)
		{
			col = column;
		}

		public int Compare(object x, object y)
		{
			return String.Compare(((ListViewItem)x).SubItems[col].Text, ((ListViewItem)y).SubItems[col].Text);
		}
	}
}
