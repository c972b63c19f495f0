using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace TorroTec
{
	/// <summary>
	/// Fills pick lists from the standard code lists: each entry is "code", a tab, and the text.
	/// </summary>
	public static class CodeListLibrary
	{
		public static void AddCodesToValueList(IEnumerable<CodeText> codes, List<string> valueList)
		{
			valueList.AddRange(codes.Select(c => c.Code + "\t" + c.Text));
		}

		public static void AddCodesToValueList(IDictionary<string, string> codes, List<string> valueList)
		{
			valueList.AddRange(codes.Select(c => c.Key + "\t" + c.Value));
		}

		public static void AddCodesToListBox(IEnumerable<CodeText> codes, ListBox listBox)
		{
			listBox.Items.AddRange(codes.Select(c => (object)(c.Code + "\t" + c.Text)).ToArray());
		}

		public static void AddCodesToListBox(IDictionary<string, string> codes, ListBox listBox)
		{
			listBox.Items.AddRange(codes.Select(c => (object)(c.Key + "\t" + c.Value)).ToArray());
		}
	}
}
