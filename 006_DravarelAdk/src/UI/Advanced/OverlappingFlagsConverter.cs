using System;
using System.Reflection;
using System.Text;
using System.Globalization;
using System.ComponentModel;

namespace Dravarel.Adk.UI.Advanced
{

	// This class is a subclass of EnumConverter that converts
	// values an Enum where the value may be an arbitrary OR
	// sum of some enumerands to and from a string.
	public class OverlappingFlagsConverter
		: EnumConverter
	{
		public OverlappingFlagsConverter( Type type )
			: base( type )
		{
		}

		#region convert to text
		
		/// <summary>
		/// A flag named here is dropped when another named flag that is set fully contains it. For
		/// example, with A=1, B=2 and AB=3, the value 3 becomes "AB".
		/// </summary>
		private static string convertToText( Enum e, string listSeparator )
		{
			// Get the Uint64 value of e
			UInt64 bits = Convert.ToUInt64( e );
			FieldInfo[] fields = e.GetType().GetFields(BindingFlags.Public | BindingFlags.Static );

			// Build a string for the value
			int  i   = 0;
			UInt64 unnamedBits = bits;

			// Store the values as you go.
			UInt64[] values = new UInt64[ fields.Length ];
			string[] names = new string[ fields.Length ];
			
			foreach (FieldInfo fi in fields)
			{
				string name = fi.Name;
				// The field value is cast through int, so this only works for enums whose
				// underlying type is int.
				UInt64 val = (UInt64)( (int)(fi.GetValue(null)) );

				// A field matches only when all of its bits are set in the value. A zero-valued
				// field matches every value.
				if( ( val & bits ) == val )
				{
					unnamedBits &= ~val;
					values[ i ] = val;
					names[ i ] = name;
					i++;
				}
					
			}
			StringBuilder sb = new StringBuilder();
			for( int j = 0; j < i; j++ )
			{
				bool overlaps = false;
				// now see if this overlaps
				for( int k = 0; k < i; k++ )
				{
					// Don't check yourself...
					if( k != j )
					{
						// Two matching fields with equal values both count as overlapping, so both
						// are left out.
						if( ( values[ k ] & values[ j ] )  == values[ j ] )
						{
							// it overlaps, don't use it
							overlaps = true;
						}
					}
				}

				// did this overlap something else
				if( !overlaps )
				{
					// No it did not, add it
					sb.Append( listSeparator );
					sb.Append( names[ j ] );

				}
			}

			// Any bits that no named field covers are appended as a number, so the text still
			// carries the whole value.
			if( unnamedBits != 0 )
			{
				sb.Append( listSeparator );
				sb.Append( unnamedBits );
			}
			
			// When nothing was appended, return the numeric value as text
			if( sb.Length == 0 )
			{
				return bits.ToString();
			}

			// Return the string after trimming the leading separator
			return sb.ToString( listSeparator.Length, (sb.Length - listSeparator.Length ) );

		}

		#endregion

		#region convert to enum

		/// <summary>
		/// This yields the same non-overlapping set of flags as convertToText, but as enum values.
		/// </summary>
		private static Enum[] convertToEnumArray( Enum e )
		{
		  UInt64 bits = Convert.ToUInt64( e );
			FieldInfo[] fields = e.GetType().GetFields(BindingFlags.Public | BindingFlags.Static );

			int  i   = 0;
			UInt64 unnamedBits = bits;

			// Store the values as you go.
			UInt64[] values = new UInt64[ fields.Length ];
			Enum[] enums = new Enum[ fields.Length ];
			foreach (FieldInfo fi in fields)
			{
				string name = fi.Name;
				UInt64 val = (UInt64)(int)(fi.GetValue(null));

				if( ( val & bits ) == val )
				{
					unnamedBits &= ~val;
					values[ i ] = val;
					enums[ i ] = (Enum)fi.GetValue(null);
					i++;
				}
					
			}

			// handle the case where there is an un-named bit...
			if( unnamedBits != 0 )
			{
				// A user needs to create an enumeration for e
				throw new NotSupportedException( "Un-named bits in " + e.GetType().FullName );
			}
			else
			{
				int numToUse = 0;
				Enum[] temp = new Enum[ i ];
				for( int j = 0; j < i; j++ )
				{
					bool overlaps = false;
					// now see if this overlaps
					for( int k = 0; k < i && !overlaps; k++ )
					{
						// Don't check yourself...
						if( k != j )
						{
							// Ok this one isn't yourself.  Is there overlap?
							if( ( values[ k ] & values[ j ] )  == values[ j ] )
							{
								// it overlaps, don't use it
								overlaps = true;
							}
						}
					}

					// did this overlap something else
					if( !overlaps )
					{
						temp[numToUse] = enums[ j ];
						numToUse++;
					}
				}

				Enum[] retval = new Enum[ numToUse ];
			
				Array.Copy( temp, retval, numToUse );
			
				return retval;
			}

		}

		#endregion

		public override object ConvertTo( ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType )
		{
			Enum eValue = value as Enum;
			if( eValue != null )
			{
				if( destinationType == typeof( string ) )
				{
					// The separator is always a comma, as the inherited parsing splits on commas.
					return convertToText( eValue, ", " );

				}

				//return all the enum vales
				if( destinationType == typeof( Enum[] ) )
				{
					return convertToEnumArray( eValue );
				}
			}
			return base.ConvertTo( context, culture, value, destinationType );
		}
		/// <summary>
		/// Returning false lets the editor accept combined values that are not among the standard
		/// values.
		/// </summary>
		public override bool GetStandardValuesExclusive( ITypeDescriptorContext context )
		{
			// since this converter supports FlagsConverter return false to
			// allow bitwise in form string|string formats
			return false;
		}
	}
}
