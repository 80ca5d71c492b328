/*
 * Display options for documents, with defaults; ViewerSettings.Read overrides each from a config
 * key starting "Document ".
 */
namespace ADKViewer
{
	internal class ViewerDocumentSettings
	{
		public bool OverrideDocumentProperties = false;
		public bool ShowTrailingZeroes = true;
		public bool ShowThousandsSeparator = false;
		public bool UseObjectScale = false;

		public ViewerDocumentSettings()
		{
		}
	}
}
