namespace ADKViewer
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;

	/// <summary>
	/// The Help About dialog: the program's name, build and copyright, and a link to the product
	/// home page from the localized strings.
	/// </summary>
	public class AboutBox : System.Windows.Forms.Form
	{
		public AboutBox(IntlStrings strings)
		{
			Text = "About MicroGDS Viewer";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = MinimizeBox = ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterParent;
			ClientSize = new Size(360, 150);
			Label about = new Label();
			about.Text = "MicroGDS Viewer\nBuild " + Dravarel.BuildStamp.StampString + "\n" + Dravarel.BuildStamp.Copyright_2003 + "\n" + Dravarel.BuildStamp.Trademark_MicroGDS;
			about.SetBounds(12, 12, 336, 70);
			LinkLabel home = new LinkLabel();
			home.Text = strings.HomePageURL;
			home.SetBounds(12, 86, 336, 20);
			home.LinkClicked += delegate { System.Diagnostics.Process.Start(home.Text); };
			Button ok = new Button();
			ok.Text = "OK";
			ok.DialogResult = DialogResult.OK;
			ok.SetBounds(273, 114, 75, 26);
			Controls.AddRange(new Control[] { about, home, ok });
			AcceptButton = CancelButton = ok;
		}
	}
}
