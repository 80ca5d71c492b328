namespace ADKViewer
{
	using System;
	using System.Collections;
	using System.Configuration;
	using Microsoft.Win32;

	//
	// interior viewer settings
	//
	internal class ViewerSettings
	{
		/// <summary>
		/// Also sets how many registry slots are read for recent files, and caps how many are
		/// written.
		/// </summary>
		public int		MRUFiles = 4;
		public bool		CheckFilesOnOpen;
		public bool		TextAsFormulas;
		public double	RasterCache = 0.25;	// Raster cache size in Megabytes
		public ViewerDeviceSettings Viewer = new ViewerDeviceSettings();
		public ViewerDeviceSettings Printer = new ViewerDeviceSettings();
		public ViewerDocumentSettings Document = new ViewerDocumentSettings();
		/// <summary>
		/// After Read this has MRUFiles entries, with null in any slot the registry lacks.
		/// </summary>
		public string[] RecentFiles = new string[0];

// properties window support
// NB: Caution!! must be non-public, otherwise they'll appear in Properties window
		Hashtable stringTable = new Hashtable();	// in case we ever need it - not yet

		internal ViewerSettings()
		{
		}

		//
		// grab and write values from ".config" file
		//
		void ReadConfig(AppSettingsReader rdr, ref bool b, string name)
		{
			// AppSettingsReader throws InvalidOperationException when the key is missing or its
			// text will not convert to the type. The catch then keeps the field's current value as
			// the default.
			try
			{
				b = (bool)rdr.GetValue(name, b.GetType());
			}
			catch (InvalidOperationException)
			{
				// horrid exception - being .NET specific won't help us
				// settings files should always be OK
			}
		}
		void ReadConfig(AppSettingsReader rdr, ref int i, string name)
		{
			try
			{
				i = (int)rdr.GetValue(name, i.GetType());
			}
			catch (InvalidOperationException)
			{
				// horrid exception - being .NET specific won't help us
				// settings files should always be OK
			}
		}
		void ReadConfig(AppSettingsReader rdr, ref double d, string name)
		{
			try
			{
				d = (double)rdr.GetValue(name, d.GetType());
			}
			catch (InvalidOperationException)
			{
				// horrid exception - being .NET specific won't help us
				// settings files should always be OK
			}
		}

		internal void Read()
		{
			// Order matters: MRUFiles must be read before the registry lookup at the end, which
			// sizes RecentFiles by it. Keys missing from the config leave the defaults in place.
			AppSettingsReader configReader = new AppSettingsReader();

			//
			// view - override from shared config
			//
			ReadConfig(configReader, ref this.MRUFiles, "MRUFiles");
			ReadConfig(configReader, ref this.CheckFilesOnOpen, "CheckFilesOnOpen");
			ReadConfig(configReader, ref this.TextAsFormulas, "TextAsFormulas");
			ReadConfig(configReader, ref this.RasterCache, "RasterCache");
			
			//
			// documents
			//
			ReadConfig(configReader, ref this.Document.OverrideDocumentProperties, "Document OverrideDocumentProperties");
			ReadConfig(configReader, ref this.Document.ShowTrailingZeroes, "Document ShowTrailingZeroes");
			ReadConfig(configReader, ref this.Document.ShowThousandsSeparator, "Document ShowThousandsSeparator");
			ReadConfig(configReader, ref this.Document.UseObjectScale, "Document UseObjectScale");

			//
			// devices
			//
			ReadConfig(configReader, ref this.Viewer.Greeking, "Viewer Greeking");
			ReadConfig(configReader, ref this.Viewer.RasterStretchOptimise, "Viewer RasterStretchOptimise");
			ReadConfig(configReader, ref this.Viewer.RasterParallelogramOptimise, "Viewer RasterParallelogramOptimise");
			ReadConfig(configReader, ref this.Viewer.RasterStretchDIBits, "Viewer RasterStretchDIBits");
			ReadConfig(configReader, ref this.Viewer.RasterGdiPlusOptimise, "Viewer RasterGdiPlusOptimise");
			ReadConfig(configReader, ref this.Viewer.AntiAliasText, "Viewer AntiAliasText");
			// Only the printer's line widths come from the config; the viewer's keep their
			// defaults.
			ReadConfig(configReader, ref this.Printer.Greeking, "Printer Greeking");
			ReadConfig(configReader, ref this.Printer.RasterStretchOptimise, "Printer RasterStretchOptimise");
			ReadConfig(configReader, ref this.Printer.RasterParallelogramOptimise, "Printer RasterParallelogramOptimise");
			ReadConfig(configReader, ref this.Printer.RasterStretchDIBits, "Printer RasterStretchDIBits");
			ReadConfig(configReader, ref this.Printer.RasterGdiPlusOptimise, "Printer RasterGdiPlusOptimise");
			ReadConfig(configReader, ref this.Printer.AntiAliasText, "Printer AntiAliasText");
			ReadConfig(configReader, ref this.Printer.LineWidthMono, "Printer LineWidthMono");
			ReadConfig(configReader, ref this.Printer.LineWidthColour, "Printer LineWidthColour");

			//
			// get MRU from the registry
			//
			GetMRUFilesFromRegistry();
		}

		internal void Write()
		{
			//
			// write MRU back to the registry
			//
			WriteMRUFilesToRegistry();
		}

		//
		// Get Win32 settings from the registry
		//
		void GetMRUFilesFromRegistry()
		{
			//
			// Get history information from the registry
			//
			RecentFiles = new string[this.MRUFiles];
			// Slots that are never read stay null; RecentFilesList's constructor skips null
			// entries.
			RecentFiles.Initialize();
			try
			{
				// Opened read-only. If the key is absent, every slot stays null.
				RegistryKey viewer = Registry.CurrentUser.OpenSubKey(
					@"Software\Dravarel\MicroGDS Viewer\1.0\RecentFiles");
				if (viewer == null)
				{
					return;
				}
				// Any registry failure is swallowed, keeping the entries read before it.
				for (int i = 0; i < this.MRUFiles; i++)
				{
					string s = "File" + (i + 1).ToString();
					string v = (string)viewer.GetValue(s);
					if (v != null)
					{
						RecentFiles[i] = v;
					}
				}
			}
			catch (Exception)
			{
				//
				// Ignore
				//
			}

		}

		// Ensure that a registry key exists for the specified entry under
		// the root
		RegistryKey EnsureRegistryKey(RegistryKey root, string path)
		{
			RegistryKey cur = root;
			// A leading backslash gives an empty first segment, which is skipped. Each level is
			// opened writable and created if absent.
			string[] keys = path.Split('\\');
			foreach (string key in keys)
			{
				if (key == "")
				{
					continue;
				}
				RegistryKey res = cur.OpenSubKey(key, true);
				if (res == null)
				{
					res = cur.CreateSubKey(key);
				}
				cur = res;
			}
			return cur;
		}

		void WriteMRUFilesToRegistry()
		{
			try
			{
				RegistryKey key = Registry.CurrentUser;
				RegistryKey viewer = EnsureRegistryKey(key, @"\Software\Dravarel\MicroGDS Viewer\1.0\RecentFiles");
				//
				// Clear old values
				//
				for (int i = 0; i < 9; i++)
				{
					string s = "File" + (i + 1).ToString();
					// Deletes File1 to File9 whatever MRUFiles is, so slots left by a larger
					// earlier setting go. Deleting an absent value raises no error.
					viewer.DeleteValue(s, false);
				}

				int n = 0;
				int count = Math.Min(this.MRUFiles, RecentFiles.Length);
				for (int i = 0; i < count; i++)
				{
					// Empty entries are skipped and the rest are renumbered from File1, so {"a",
					// "", "b"} writes File1=a and File2=b.
					if (RecentFiles[i] != "")
					{
						string s = "File" + (++n).ToString();
						viewer.SetValue(s, RecentFiles[i]);
					}
				}
			}
			catch (Exception)
			{
				//
				// Ignore
				//
			}
		}

		internal void SetRecentFiles(string[] ss)
		{
			// Stores the array itself, not a copy. It reaches the registry only on Write.
			RecentFiles = ss;
		}
	}
}
