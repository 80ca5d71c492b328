/*
 * Fixed 8-byte opaque value type laid out for native code; copying and destroying it are done by
 * native helpers through raw pointers rather than by managed code.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace VELVOVO
{
	[StructLayout(LayoutKind.Sequential, Size=8)]
	[NativeCppClass]
	internal struct NativeRecord
	{
		#region Private Members

		/// <summary>
		/// The only field; it sets the struct's 8-byte size.
		/// </summary>
		private Int64 cs_pad;

		#endregion
		#region Constructors and Destructors

		/// <summary>
		/// Both helpers forward raw pointers unchanged to Module1, so callers must pass valid
		/// NativeRecord storage.
		/// </summary>
		[SpecialName]
		unsafe public static void Assign(VELVOVO.NativeRecord* target, VELVOVO.NativeRecord* source)
		{
			Module1.bzd(target, source);
		}

		[SpecialName]
		unsafe public static void Destroy(VELVOVO.NativeRecord* record)
		{
			Module1.bze(record);
		}

		#endregion
	};
}
