namespace ADKViewer
{
	using System.ComponentModel;
	using System.Resources;

	/// <summary>
	/// Holds the localized interface texts as plain fields, filled once when the component is
	/// built.
	/// </summary>
	public class IntlStrings : Component
	{
		public IntlStrings()
		{
			InitializeComponent();
			//
			// Get all the resource strings into public fields
			//
			ResourceManager resources = new ResourceManager(typeof(IntlStrings));
			// Each lookup uses the UI culture current at construction, so a later culture change
			// does not refresh these fields. A key absent from the resources leaves its field
			// null.
			PrinterError = resources.GetString("PrinterError.Caption");
			PrinterErrorNoPrinters = resources.GetString("PrinterErrorNoPrinters.Text");
			PrinterErrorNotComplete = resources.GetString("PrinterErrorNotComplete.Text");
			FileClosing = resources.GetString("FileClosing.Text");
			FileOpening = resources.GetString("FileOpening.Text");
			FileOpenError = resources.GetString("FileOpenError.Caption");
			FileOpenErrorFormat = resources.GetString("FileOpenErrorFormat.Text");
			ADKError = resources.GetString("ADKError.Text");
			MRUFileFormat = resources.GetString("MRUFileFormat.Text");
			HomePageURL = resources.GetString("HomePageURL.Text");
			PrintHelpKeyword = resources.GetString("PrintHelpKeyword.Text");
			TitleFormat = resources.GetString("TitleFormat.Text");
			OversizePrintText = resources.GetString("OversizePrint.Text");
			OversizePrintCaption = resources.GetString("OversizePrint.Caption");
		}

		private void InitializeComponent()
		{
			components = new Container();
		}

		#region Strings of which only UI specific copies are kept
		//
		// Errors
		public string PrinterError;						// caption for printer error messages MessageBox
		public string PrinterErrorNoPrinters;			// no installed printers
		public string PrinterErrorNotComplete;			// last print job incomplete
		public string FileClosing;						// prompt to ask user if they want to save changes
		public string FileOpening;						// progress indication
		public string FileOpenError;					// caption
		public string FileOpenErrorFormat;				// error message			
		public string ADKError;							// caption and message for ADK exceptions
		/// <summary>
		/// RecentFilesList formats this with the one-based item number as {0} and the file path as
		/// {1}.
		/// </summary>
		public string MRUFileFormat;					// format string for MRU items
		public string HomePageURL;						// URL of the product home page
		public string PrintHelpKeyword;					// Help keyword for printing
		public string TitleFormat;						// template for default window title
		public string OversizePrintText;				// message to the effect the page exceeds the printer size
		public string OversizePrintCaption;				// and the caption for the message box
		#endregion

		#region Private members
		private Container components;
		#endregion
	}
}
