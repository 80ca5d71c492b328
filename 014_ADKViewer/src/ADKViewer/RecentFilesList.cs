namespace ADKViewer
{
	using System;
	using System.Windows.Forms;
	using System.Collections;

	internal class RecentFilesList
	{
		/// <summary>
		/// The visible count is capped at the number of menu items. Null or empty paths are
		/// dropped.
		/// </summary>
		public RecentFilesList(Form1 fm, int n, string[] files, MenuItem[] mruItems, MenuItem trailer)
		{
			form = fm;
			N = Math.Min(n, mruItems.Length);
			Files = new ArrayList(mruItems.Length);
			//
			// Add only non-empty strings to initial list
			//
			foreach (string s in files)
			{
				if (s != null && s != "")
				{
					Files.Add(s);
				}
			}
			MRUItems = mruItems;
			trailingSep = trailer;

			Verify();
		}

		public void Add(string file)
		{
			// An empty path, or one already at the top, changes nothing. Otherwise any earlier
			// copy is removed and the path moves to the front.
			if (file == "" || (Files.Count > 0 && (string)Files[0] == file))
			{
				return;
			}
			Files.Remove(file);
			Files.Insert(0, file);

			Verify();
		}

		public void Remove(string s)
		{
			Files.Remove(s);

			Verify();
		}

		public string[] GetFiles()
		{
			string[] ss = new string[Files.Count];
			for (int i = 0; i < ss.Length; i++)
			{
				ss[i] = (string)Files[i];
			}
			return ss;
		}

		private void Verify()
		{
			int i = MRUItems.Length - 1;
			// Hides items from the end while they lie past N, past the list, or hold an empty
			// path. The remaining items are relabelled and shown.
			while (i >= 0 && (i >= N || i >= Files.Count || (string)Files[i] == ""))
			{
				MRUItems[i].Visible = false;
				i--;
			}
			while (i >= 0)
			{
				MRUItems[i].Text = LabelFromString(i, (string)Files[i]);
				MRUItems[i].Visible = true;
				i--;
			}
			if (trailingSep != null)
			{
				// The separator shows only when the first item does.
				trailingSep.Visible = MRUItems[0].Visible;
			}
		}

		//
		// format a menu item label from the file string
		// item index (0: "FILE1", 1: "FILE2", etc)
		// pragmatically calls the format routine and then finds the 
		// portion of the expansion that was the argument
		//
		string LabelFromString(int i, string s)
		{
			return string.Format(form.MyIntlStrings.MRUFileFormat, i + 1, s);
		}

		string StringFromLabel(int i, string label)
		{
			// Formats a probe path to measure the fixed text before and after it. With a format of
			// "{0} {1}" and i 0, the probe is "1 XXX": prefix 2, suffix 0. The label "1 a.dwg"
			// then gives "a.dwg".
			string canonical = LabelFromString(i, "XXX");
			int XXX = canonical.IndexOf("XXX");
			int len = canonical.Length - (XXX + 3);
			string s = label.Substring(0, label.Length - len);
			return s.Substring(XXX);
		}

		// Return the index of a menu item or -1.
		private int ItemIndex(MenuItem item)
		{
			// Matches by reference, not by text.
			for (int i = 0; i < MRUItems.Length; i++)
			{
				if (item == MRUItems[i])
				{
					return i;
				}
			}
			return -1;
		}

		public string File(MenuItem item)
		{
			int i = ItemIndex(item);
			if (i == -1)
			{
				// An item not in the list yields an empty path.
				return "";
			}
			return StringFromLabel(i, item.Text);
		}

		#region Private members
		ArrayList Files;
		MenuItem[] MRUItems;
		MenuItem trailingSep;
		int N;
		Form1 form;
		#endregion
	}
}
