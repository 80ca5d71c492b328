/*
 * Rendering options for one output device, with defaults; ViewerSettings keeps one for the screen
 * and one for the printer.
 */
namespace ADKViewer
{
	internal class ViewerDeviceSettings
	{
		public int Greeking = 4;
		public bool RasterStretchOptimise = true;
		public bool RasterParallelogramOptimise = true;
		public bool RasterStretchDIBits = true;
		public bool RasterGdiPlusOptimise = true;
		public bool AntiAliasText = true;
		public int LineWidthMono = 1;
		public int LineWidthColour = 2;
		public ViewerDeviceSettings()
		{
		}
	}
}
