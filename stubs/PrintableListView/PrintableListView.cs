// Stand-in for the third party's PrintableListView control, which isn't on this machine: a
// ListView that carries the print settings its users set (FitToPage, Title). Printing itself
// is not called by the suite.
using System.ComponentModel;
using System.Windows.Forms;

namespace PrintableListView
{
	public class PrintableListView : ListView
	{
		/// <summary>Scale a printed page so that every column fits its width.</summary>
		[DefaultValue(false)]
		public bool FitToPage { get; set; }

		/// <summary>The heading of a printed page.</summary>
		[DefaultValue("")]
		public string Title { get; set; } = string.Empty;
	}
}
