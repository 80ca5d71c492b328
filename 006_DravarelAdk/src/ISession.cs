using System.ComponentModel;

namespace Dravarel.Adk
{
	/// <summary>
	/// The GDT session.
	/// </summary>
	public interface ISession
	{
		// 1.
		[Description( "The vector-font directory" )]
		[Category( "Behavior" )]
		string FontFolder { get; set; }

		// 2.
		[Description( "The renderer file directory" )]
		[Category( "Behavior" )]
		string RendererFileFolder { get; set; }

		// 3.
		[Description( "Controls the generation of diagnostic trace messages, mainly for support purposes" )]
		[Category( "Behavior" )]
		bool ShowDiagnostics { get; set; }

		// 4.
		[Description( "Controls whether documents are checked for validity when opened" )]
		[Category( "Behavior" )]
		bool CheckFilesOnOpen { get; set; }

		// 5.
		DocumentCollection Documents { get; }

		// 6.
		[Description( "Represents the size of the raster tile cache, as a fraction of the size of the computer's memory" )]
		[Category( "Behavior" )]
		double RasterCache { get; set; }

	}
}
