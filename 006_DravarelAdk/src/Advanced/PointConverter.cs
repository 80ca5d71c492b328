using System.Globalization;
using System.ComponentModel;
using System.Collections;
using System.Reflection;
using System.ComponentModel.Design.Serialization;
using Dravarel.Adk;

namespace Dravarel.Adk.Advanced
{
	/// <summary>
	/// Type converter for the Point type, which provides an expandable object
	/// in the property editor
	/// </summary>
	public class PointConverter : ExpandableObjectConverter
	{
		#region TypeDescriptionProvider methods

		/// <summary>
		/// Determines whether the Point object may be converted from the source type.
		/// </summary>
		/// <param name="context">Object that provides type and context information</param>
		/// <param name="sourceType">Type being converted from</param>
		/// <returns>True if the type being converted from is a valid source; false otherwise.</returns>
		public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
		{
			if (sourceType == typeof(string))
			{
				return true;
			}
			return base.CanConvertFrom(context, sourceType);
		}

		/// <summary>
		/// Determines whether the Point object may be converted to the destination type.
		/// </summary>
		/// <param name="context">Object that provides type and context information</param>
		/// <param name="destinationType">Type being converted to</param>
		/// <returns>
		/// True if the object of this type may be converted to the destination type; false otherwise.
		/// </returns>
		public override bool CanConvertTo(ITypeDescriptorContext context, System.Type destinationType)
		{
			if (typeof(InstanceDescriptor) == destinationType)
			{
				return true;
			}
			return base.CanConvertTo(context, destinationType);
		}

		/// <summary>
		/// Force System.ComponentModel to use CreateInstance.
		/// </summary>
		/// <param name="context"></param>
		/// <returns></returns>
		public override bool GetCreateInstanceSupported(ITypeDescriptorContext context)
		{
			return true;
		}
		#endregion

		#region Converter methods

		/// <summary>
		/// Converts the given value to the Point object.
		/// The string uses a culture specific list separator between the three coordinates.
		/// </summary>
		/// <param name="context">Object that provides type and context information</param>
		/// <param name="culture">Object that provides culture information</param>
		/// <param name="value">Object being converted</param>
		/// <returns>New Point value if conversion successful.</returns>
		/// <exception cref="System.ArgumentNullException"><c>value</c> is <c>null</c></exception>
		/// <exception cref="System.ArgumentNullException"><c>culture</c> is <c>null</c></exception>
		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			if (value == null)
			{
				throw new System.ArgumentNullException("value");
			}

			if (culture == null)
			{
				throw new System.ArgumentNullException("culture");
			}

			string s = value as string;
			if (s != null)
			{
				NumberFormatInfo nfi = culture.NumberFormat;
				// Splits on the whole separator string. Anything other than exactly three parts
				// falls to the base converter, which throws for a string.
				string[] components = s.Split(new string[] { culture.TextInfo.ListSeparator }, System.StringSplitOptions.None);
				if (components.Length == 3)
				{
					// double.Parse uses the culture's number format, so a separator equal to the
					// decimal mark would break the parse.
					return new Point(
						double.Parse(components[0], nfi),
						double.Parse(components[1], nfi),
						double.Parse(components[2], nfi)
					);
				}
			}

			return base.ConvertFrom(context, culture, value);
		}

		/// <summary>
		/// Converts the given value object to the specified type, using the arguments.
		/// reverses ConvertFrom.
		/// </summary>
		/// <param name="context">Object that provides type and context information</param>
		/// <param name="culture">Object that provides culture info</param>
		/// <param name="value">Object being converted.</param>
		/// <param name="destinationType">Type being converted to.</param>
		/// <returns>New object of destinationType if conversion succeeds.</returns>
		/// <exception cref="System.ArgumentNullException"><c>value</c> argument is null</exception>
		/// <exception cref="System.ArgumentNullException"><c>destinationType</c> argument is null</exception>
		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value,
			System.Type destinationType)
		{
			// A null culture falls back to the current culture, whereas ConvertFrom throws in that
			// case.
			if (culture == null)
			{
				culture = CultureInfo.CurrentCulture;
			}

			if (value == null)
			{
				throw new System.ArgumentNullException("value");
			}

			if ((System.Type)null == destinationType)
			{
				throw new System.ArgumentNullException("destinationType");
			}

			if (value is Point)
			{
				Point c = (Point)value;
				if (typeof(InstanceDescriptor) == destinationType)
				{
					//create and return an instance descriptor
					System.Reflection.ConstructorInfo ctor = typeof(Point).GetConstructor(new System.Type[] { typeof(double), typeof(double), typeof(double) });
					// The descriptor lets design-time serialization emit a call to the constructor
					// that takes three doubles.
					if (ctor != (System.Reflection.ConstructorInfo)null)
					{
						return new InstanceDescriptor(ctor, new object[] { c.X, c.Y, c.Z });
					}
				}
				else if (typeof(string) == destinationType)
				{
					NumberFormatInfo nfi = culture.NumberFormat;
					string listSeparator = culture.TextInfo.ListSeparator;
					// Produces the same separator and number format that ConvertFrom reads, so the
					// text round-trips in one culture.
					return c.X.ToString(nfi) + listSeparator + c.Y.ToString(nfi) + listSeparator + c.Z.ToString(nfi);
				}
			}
			return base.ConvertTo(context, culture, value, destinationType);
		}

		/// <summary>
		/// Creates an instance of the Point using a set of property name/value pairs. Valid Point property names are
		/// "X", "Y" and "Z".
		/// </summary>
		/// <param name="context">Object that provides type and context information</param>
		/// <param name="propertyValues">Dictionary of property name, value objects</param>
		/// <returns>Point composed of property name, value pairs.</returns>
		/// <exception cref="System.ArgumentNullException"><c>propertyValues</c> is null</exception>
		public override object CreateInstance(ITypeDescriptorContext context, IDictionary propertyValues)
		{
			if (propertyValues == null)
			{
				throw new System.ArgumentNullException("propertyValues");
			}

			// A missing key gives null and hands the work to the base converter. A value that is
			// not a boxed double throws at the unbox.
			object x = propertyValues["X"];
			object y = propertyValues["Y"];
			object z = propertyValues["Z"];
			if (x != null && y != null && z != null)
			{
				return new Point((double)x, (double)y, (double)z);
			}
			return base.CreateInstance(context, propertyValues);
		}
		#endregion
	}
}
