/*
 * Supplies a description whose text is looked up in a resource set named after the given type's
 * namespace, keyed by the type name plus an optional member name.
 */
using System;
using System.ComponentModel;
using System.Resources;

namespace Dravarel.Adk.UI.Advanced
{
	/// <summary>
	/// A description whose text is looked up in the "Descriptions" resources
	/// of the namespace of a given type.
	/// </summary>
	[AttributeUsage( AttributeTargets.All )]
	public class AdkDescriptionAttribute
		: DescriptionAttribute
	{
		private Type resourceType;
		private string memberName;

		public AdkDescriptionAttribute( Type resourceType )
		{
			this.resourceType = resourceType;
		}

		public AdkDescriptionAttribute( Type resourceType, string memberName )
		{
			this.resourceType = resourceType;
			this.memberName = memberName;
		}

		public override string Description
		{
			get
			{
				// The text found, or a placeholder naming the missing key, is stored in
				// DescriptionValue, so later reads skip the lookup whenever it is non-empty.
				if( DescriptionValue == null || DescriptionValue.Length == 0 )
				{
					string resourceKey = resourceType.Name;
					if( memberName != null )
					{
						// For example, a type named Foo with member Bar gives the key Foo.Bar.
						resourceKey = resourceKey + "." + memberName;
					}
					string baseName = resourceType.Namespace + ".Descriptions";
					string text = new ResourceManager( baseName, resourceType.Assembly ).GetString( resourceKey );
					if( text == null )
					{
						text = string.Format( "[resource {0} not found in {1},{2}]", resourceKey, baseName, resourceType.Assembly.GetName().Name );
					}
					DescriptionValue = text;
				}
				return base.Description;
			}
		}
	}
}
