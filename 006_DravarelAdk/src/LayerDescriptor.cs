/*
 * Declares an abstract read-only summary of a layer (link number, name, path, UTC creation and
 * last-write times, and length), with every value supplied by a subclass.
 */
using System;

namespace Dravarel.Adk
{
	public abstract class LayerDescriptor
	{
		public abstract int LinkNumber
		{
			get;
		}

		public abstract string Name
		{
			get;
		}

		public abstract Path Path
		{
			get;
		}

		public abstract DateTime CreationTimeUtc
		{
			get;
		}

		public abstract DateTime LastWriteTimeUtc
		{
			get;
		}

		public abstract long Length
		{
			get;
		}
	}
}
