/*
 * A read-only abstract description of a stored window: name, path, UTC times and length.
 */
using System;

namespace Dravarel.Adk
{
	public abstract class WindowDescriptor
	{
		public abstract string Name { get; }
		public abstract Path Path { get; }
		public abstract DateTime CreationTimeUtc { get; }
		public abstract DateTime LastWriteTimeUtc { get; }
		public abstract long Length { get; }
	}
}
