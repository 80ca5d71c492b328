/*
 * Lets a property grid rebuild a DrawMode from its edited sub-properties, because
 * GetCreateInstanceSupported returns true.
 */
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;

namespace Dravarel.Adk.UI.Advanced
{
	[Description( "Design helper for DrawMode" )]
	public class DrawModeConverter
		: ExpandableObjectConverter
	{
		public override bool GetCreateInstanceSupported( ITypeDescriptorContext context )
		{
			return true;
		}
		public override object CreateInstance( ITypeDescriptorContext context, IDictionary propertyValues )
		{
			DrawMode val = new DrawMode();
			// A null dictionary yields a default DrawMode.
			if( propertyValues != null )
			{
				foreach( DictionaryEntry d in propertyValues )
				{
					// Keys other than Fill, Contents and Color are ignored; a value of the wrong
					// type throws on the cast.
					switch( d.Key as string )
					{
						case "Fill":		val.Fill = (bool)d.Value; break;
						case "Contents":	val.Contents = (DrawContents)d.Value; break;
						case "Color":		val.Color = (ColorDefinition)d.Value; break;
					}
				}
			}
			return val;
		}
	}
}
