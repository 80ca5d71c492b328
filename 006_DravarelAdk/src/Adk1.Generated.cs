namespace Dravarel.Adk
{
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Drawing;
	using System.Linq;
	using System.Globalization;
	using System.IO;
	using Dravarel.Adk.Internal;
	
	#region MnemonicDefinition
	
	[Serializable]
	[Description( "Represents a detailed description of a MicroGDS mnemonic, or attribute style." )]
	public abstract partial class MnemonicDefinition
	{
	#region ctor
	
		protected MnemonicDefinition()
		{ // empty
		}
	#endregion
		
		public string Prompt { get; set; }
		public bool Copyable { get; set; }

		public class RecordTypeComputation		: ITextComputation { public RecordTypeComputation() { /* empty */ }}
		public class LinestyleComputation  		: ITextComputation { public LinestyleComputation() { /* empty */ }}
		public class CharstyleComputation  		: ITextComputation { public CharstyleComputation() { /* empty */ }}
		public class MaterialComputation		: ITextComputation { public MaterialComputation() { /* empty */ }}
		public class LightstyleComputation		: ITextComputation { public LightstyleComputation() { /* empty */ }}
		public class ColourComputation     		: ITextComputation { public ColourComputation() { /* empty */ }}
		public class WindowNameComputation 		: ITextComputation { public WindowNameComputation() { /* empty */ }}

		public abstract class ExternalComputation
		{
			public string DatabaseLink { get; set; }
			public string SelectionQuery { get; set; }
			public List<string> Parameters { get; set; }
		}

		public class ExternalText : ExternalComputation, ITextComputation { /* empty */ }

		public abstract class NumberMnemonic : MnemonicDefinition
		{
			public ushort	MaxNumList			{ get; set; }
			public int		Leading				{ get; set; }
			public int		Trailing			{ get; set; }
			public bool		ShowTrailingZeros	{ get; set; }
			public bool		ShowThousands		{ get; set; }
		}

		public class ExternalNumber : ExternalComputation, IDoubleComputation, IIntegerComputation { /* empty */ }

		public class WindowScaleComputation		: IDoubleComputation {}
		public class PrimitiveCountComputation	: IIntegerComputation {}
		public class ObjectCountComputation		: IIntegerComputation {}

		/// <summary>
		/// The enum numbering starts at 1, so default(CoordinateSpace) is 0 and matches neither
		/// member. That is why the property initialiser sets Drawing explicitly.
		/// </summary>
		public enum CoordinateSpace { Drawing = 1, ObjectSpace }
		public abstract class CoordinateSpaceComputation
		{
			/// <summary>
			/// Measurements default to drawing coordinates unless set otherwise.
			/// </summary>
			public CoordinateSpace Coordinates { get; set; } = CoordinateSpace.Drawing;
		}
	
		public class LineLengthComputation : CoordinateSpaceComputation, ILengthComputation {}

		public abstract class OrdinateComputation : CoordinateSpaceComputation, ILengthComputation
		{
			public OrdinateAxis Ordinate { get; set; }
		}

		public class TextJustificationPointComputation : OrdinateComputation {}
		public class ObjectHookPointComputation : OrdinateComputation {}
		

	#region AreaComputation

		public abstract class AreaComputation : CoordinateSpaceComputation
		{}

		public class PolygonAreaComputation : AreaComputation
		{}


		public class SurfaceAreaComputation : AreaComputation
		{}
	#endregion AreaComputation

		public abstract class DimensionMnemonic : NumberMnemonic
		{
			public DimensionUnit Units { get; set; }
			public bool ShowUnits { get; set; }
		}

		public class VolumeComputation : CoordinateSpaceComputation {}

		public class CurrentTimeComputation { /* Empty */ }
	}

	
	public class TextMnemonic : MnemonicDefinition
	{
		public ushort MaxLines { get; set; }
		public int MinLineLength { get; set; }
		public int MaxLineLength { get; set; }

		public ITextComputation Computation { get; set; }
	}

	
	public class WordMnemonic : MnemonicDefinition
	{
		public ushort MaxNumList { get; set; }
		public string WordList { get; set; }
	}

	
	public class SingleMnemonic : MnemonicDefinition.NumberMnemonic
	{
		public ExternalNumber Computation { get; set; }
	}

	
	public class DoubleMnemonic : MnemonicDefinition.NumberMnemonic
	{
		public IDoubleComputation Computation { get; set; }
	}

	
	public class IntegerMnemonic : MnemonicDefinition
	{
		public ushort	MaxNumList		{ get; set; }
		public int		Min				{ get; set; }
		public int		Max				{ get; set; }
		public bool		ShowThousands	{ get; set; }

		public IIntegerComputation Computation { get; set; }
	}

	
	public class LengthMnemonic : MnemonicDefinition.DimensionMnemonic
	{
		public ILengthComputation Computation { get; set; }
	}					

	
	public class AreaMnemonic : MnemonicDefinition.DimensionMnemonic
	{
		public AreaComputation Computation { get; set; }
	}					

	
	public class VolumeMnemonic : MnemonicDefinition.DimensionMnemonic
	{
		public VolumeComputation Computation { get; set; }
	}					


	public class DateMnemonic : MnemonicDefinition
	{
		public enum DateType { WindowsLong, WindowsShort, Other }
		public enum TimeType { Windows, Other, Omitted }
		public ushort MaxNumList { get; set; }
		public DateType DateFormatType { get; set; }
		public string DateFormat { get; set; }
		public TimeType TimeFormatType { get; set; }
		public string TimeFormat { get; set; }
		public TimeZoneInfo TimeZoneInformation { get; set; }
		public CurrentTimeComputation Computation { get; set; }
	}

	
	public class UrlMnemonic : MnemonicDefinition
	{
		public int MinLineLength { get; set; }
		public int MaxLineLength { get; set; }

		public ExternalText Computation { get; set; }
	}

	
	public class LinkMnemonic : MnemonicDefinition
	{
		public ushort MaxNumList { get; set; }
	}
	#endregion
	#region PlainObj
	
	
	public abstract class PlainObj : Obj, IPrimitiveSet
	{
		public abstract bool ContainsItems { get; set; }

		public abstract int HighestPrimitiveLinkNumber { get; }

		public abstract string LightstyleName { get; set; }

		public abstract void PasteFrom(Stream stream, string basePathOrUri);

		public override IEnumerable<P> GetPrimitives<P>()
		{
			IPlainObjHelper me = (IPlainObjHelper) this;
			
			PrimitiveEnumHelper priEnum = me.PrimitiveEnumHelper();
			Primitive pri = priEnum.Primitive;

			// The next primitive is fetched before the candidate is yielded. This keeps the
			// enumerator one step ahead, so the caller may delete or move the yielded primitive
			// while iterating.
			while( pri != null )
			{
				// Primitives of other types are skipped silently. An empty object, or one with no
				// primitive of type P, yields nothing.
				P candidate = pri as P;
				pri = priEnum.NextPrimitive();
				
				if( candidate != null )
				    yield return candidate;
			}
		}


		public PrimitiveCollection Primitives
		{
			// A new wrapper is returned on each access. Each one enumerates the current primitives
			// at the time it is used.
			get { return new PrimitiveCollection(this); }
		}
		
		/// <summary>
		///     Creates a new GraphicalObject of class PlainObj in the
		///     specified parent.
		///     The new object is placed relative to the specified
		///     previous Obj.
		/// </summary>
		/// <param name="parent">
		///     The parent in which the object is to be created, either a
		///     Layer or an Instance
		/// </param>
		/// <param name="placeBefore">
		///     The Obj before or after which the new object is
		///     to be created.
		/// </param>
		/// <param name="ocd">
		///     The OCD of the new object.
		/// </param>
		/// <returns> The PlainObj instance which is created. </returns>
		public static PlainObj Create(ILayerLike parent, Obj placeBefore, string ocd)
		{
			if (parent == null) throw new ArgumentNullException("parent");

			// The parent must also implement ILayerLikeHelper, or the cast throws
			// InvalidCastException.
			return ((ILayerLikeHelper)parent).CreatePlainObj(placeBefore, ocd);
		}


		public PlainObj CopyTo(ILayerLike parent, Obj placeBefore)
		{
			if (parent == null) throw new ArgumentNullException("parent");

			// This copies the object into parent. The original object stays where it is.
			return ((ILayerLikeHelper) parent).CreateObj(placeBefore, this);
		}


		public override void Transform(Transformation transformation)
		{
			// Changing the axes and transforming each primitive together form one edit. If any
			// step throws, the checkpoint restores the document, so the object is never left
			// partly transformed. The exception is then rethrown unchanged.
			using (var cp = Document.GetCheckpoint())
			{
				try
				{
					// The axes are transformed before the primitives. A failure in any primitive
					// still rolls back the axes change through the checkpoint.
					Axes *= transformation;

					foreach (var primitive in Primitives)
						primitive.Transform(transformation);
				}
				catch
				{
					cp.Restore();
					throw;
				}
			}
		}
	}
	#endregion
	#region Obj

	public abstract class Obj : IAttributed, IPrimitiveSet
	{
		public abstract IEnumerable<P> GetPrimitives<P>() where P : Primitive;

		public abstract AttributeDatumCollection AttributeData { get; }

		public abstract Axes Axes { get; set; }

		public abstract Document Document { get; }

		public abstract bool IsDeleted { get; }

		public abstract Extent Extent { get; }

		public abstract Layer Layer { get; }

		public abstract ILayerLike LayerLike { get; }

		public abstract int LinkNumber { get; }

		public abstract string OcdName { get; set; }

		public abstract string ObjStyleName { get; set; }

		public abstract bool IsVirtual { get; }

		public abstract Instance Progenitor { get; }

		public abstract void Delete();

		public abstract AttributeDatum FindAttribute(string path, string mnemonic);

		public abstract void MoveTo(ILayerLike parent, Obj placeBefore);

		public abstract Ocd Ocd();

		public abstract void Transform(Transformation transformation);

		public MnemonicApplicability MnemonicApplicability => MnemonicApplicability.Obj;
		
		public Obj CopyTo(ILayerLike parent, Obj placeBefore)
		{
			if (parent == null) throw new ArgumentNullException("parent");

			return ((ILayerLikeHelper) parent).CreateObj(placeBefore, this);
		}

		
		public void InverseTransform(Transformation transformation)
		{
			// This relies on transformation.Inverse existing. PlainObj.Transform then makes the
			// whole inverse step roll back on failure.
			Transform( transformation.Inverse );	
		}
	}
	#endregion

	#region ObjCollection


	///<summary>
	///    An IEnumerable collection of Objs.
	///</summary>
	///<remarks>
	///    The purpose of this class is to facilitate the C#
	///    'foreach (Obj obj in myLayer.Objs) ...' idiom.  
	///    Note that the main reason for having ObjCollections
	///    is to permit this C# ididom.  So there's no checking
	///    of whether the collection is deleted.
	///</remarks>
	public class ObjCollection : IEnumerable<Obj>
	{
		private Layer m_layer;
		private ILayerLike m_parent;
		internal ObjCollection(Layer layer, ILayerLike parent)
		{
			m_layer = layer;
			m_parent = parent;
		}
		public IEnumerator<Obj> GetEnumerator()
		{
			ILayerHelper layer = (ILayerHelper) m_layer;
	
			OcdEnumerator ocdEnum = layer.OcdEnumerator();
			Ocd ocd = ocdEnum.Ocd;
			
			// Objects are grouped by object class. All objects of the first Ocd come before those
			// of the next Ocd, so the order is not a single layer-wide order.
			while( ocd != null )
			{
				ObjEnumHelper objEnum = ((IOcdHelper) ocd).ObjEnumHelper(m_parent, ObjSelectionMode.Child, ObjInstanceMode.Instance);
				Obj obj = objEnum.Obj;
			
				// Each object is captured in row before advancing, so the yielded object can be
				// deleted or moved during the loop.
				while( obj != null )
				{
					Obj row = obj;
					obj = objEnum.NextObj();
					
					yield return row;
				}
				
				ocd = ocdEnum.NextOcd();
			}
		}
		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}

		///<summary>
		///   Retrieve an enumerated element.
		///</summary>
		///<returns>
		///   The element whose LinkNumber property is the specified value.
		///   Null if no such element exists.
		///</returns>
		public Obj this[int linkNumber]
		{
			// This is a linear scan over the whole enumeration on every access. It returns the
			// first object with a matching LinkNumber, and null when there is none.
			get
			{
				foreach (Obj obj in this)
				{
					if (obj.LinkNumber == linkNumber) return obj;
				}
				return null;
			}
		}
	}
	#endregion
	#region Ocd
	

/// <summary>
///   A wrapper class that represents the MicroGDS concept of an object
///   class.
/// </summary>
public abstract class Ocd : IAttributed
{
	public abstract Document Document { get; }

	/// <summary>
	///   <returns>Indicates whether this object has been deleted.</returns>
	/// </summary>
	public abstract bool IsDeleted { get; }

	public abstract AttributeDatumCollection AttributeData { get; }

	public abstract Layer Layer { get; }

	public abstract string Name { get; }

	public abstract AttributeDatum FindAttribute(string path, string mnemonic);

	public abstract void MoveTo(Ocd placeBefore);

	public MnemonicApplicability MnemonicApplicability => MnemonicApplicability.Ocd;
}
	#endregion
	#region OlePrimitive

	public abstract class OlePrimitive : Primitive
	{
		[Description("The name of the linestyle in which the boundary should be drawn.")]
		[Category("Appearance")]
		[DefaultValue((string) null)]
		public abstract string LinestyleName { get; set; }

		[Description("The boundary of the OLE primitive.")]
		[Category("Appearance")]
		public abstract Polyline Polyline { get; set; }

		[Description("The location of the bottom left of the OLE object")]
		[Category("Layout")]
		public abstract Point BottomLeft { get; }

		[Description("The location of the bottom right of the OLE object")]
		[Category("Layout")]
		public abstract Point BottomRight { get; }

		[Description("The location of the top right of the OLE object")]
		[Category("Layout")]
		public abstract Point TopRight { get; }

		[Description("The location of the top left of the OLE object")]
		[Category("Layout")]
		public abstract Point TopLeft { get; }

		public abstract void SetDestination(Point bottomLeft, Point bottomRight, Point topLeft);

		public static OlePrimitive Create(PlainObj parent, Primitive placeBefore, Point bottomLeft, Point bottomRight, Point topLeft)
		{
			if (parent == null) throw new ArgumentNullException("parent");
			return ((IPlainObjHelper) parent).CreateOlePrimitive(placeBefore, bottomLeft, bottomRight, topLeft);
		}

		
		public static OlePrimitive CreateXml(PlainObj parent, Primitive placeBefore, string xml)
		{
			if (parent == null) throw new ArgumentNullException("parent");

			return ((IPlainObjHelper) parent).CreateXmlOlePrimitive(placeBefore, xml);
		}


		public OlePrimitive CopyTo(PlainObj parent, Primitive placeBefore )
		{
			if (parent == null) throw new ArgumentNullException("parent");
			
			// The copy is placed in parent relative to placeBefore. The source primitive stays
			// where it is.
			return ((IPlainObjHelper) parent).CreatePrimitive(this, placeBefore);
		}
	}
	#endregion
	#region Path
	

/// <summary> Stores a path with an optional alias name </summary>
[Serializable]
[Description("Stores a path with an optional alias name.")]
[DefaultProperty("FilePath")]
public class Path
{
	private string alias;
	private string filePath;

	/// <summary> Create a Path from an absolute path or URI </summary>
	public Path(string path)
	{
		// Invalid path characters are tolerated only if the whole string parses as an absolute
		// URI. A plain path with bad characters is rejected with ArgumentOutOfRangeException. A
		// null path throws NullReferenceException here, not ArgumentNullException.
		if (path.IndexOfAny(System.IO.Path.GetInvalidPathChars())>=0)
		{									// can it be absolute URI?
			try
			{
				new Uri(path);				// uri?
			}
			catch (UriFormatException)
			{
                throw new ArgumentOutOfRangeException("absolutePath");
			}
		}
		alias = null;
		filePath = path;
	}

	/// <summary> Create a Path with an alias </summary>
	public Path(string aliasName, string relativePath)
	{
		if (aliasName == null) throw new ArgumentNullException("aliasName");
		if (relativePath == null) throw new ArgumentNullException("relativePath");
		// An alias path must be relative, because it is appended to whatever the alias resolves
		// to. Rooted paths are rejected.
		if (relativePath.IndexOfAny(System.IO.Path.GetInvalidPathChars())>=0
		 ||	System.IO.Path.IsPathRooted(relativePath))
		{
			throw new ArgumentOutOfRangeException("relativePath");
		}
		// An empty alias name is accepted without a name check. Any other alias must pass
		// ValidName.
		if (aliasName!="" && !Globals.GlobalsImp.ValidName(aliasName))
		{
			throw new ArgumentOutOfRangeException("aliasName");
		}
		alias = aliasName;
		filePath = relativePath;
	}


	///<summary>The alias name</summary>
	[Description("The alias name")]
	public string Alias { get { return alias; } }
	

	///<summary>The absolute or alias-relative path</summary>
	[Description("The absolute or alias-relative path")]
	public string FilePath { get { return filePath; } }


	///<summary>The full path wrt in use aliases.</summary>
	public override string ToString()
	{
		// With an alias, the text has the form "<alias>relative". For example, alias "lib" with
		// "a\b.dwg" gives "<lib>a\b.dwg". An empty alias gives "<>a\b.dwg", which is distinct from
		// an unaliased path.
		if (alias == null) return filePath;
		return "<" + alias + ">" + filePath;
	}
}
	#endregion
	#region Phase
	

/// <summary>
///   Represents the appearance and filtering settings of a drawing
///   phase within a window.
/// </summary>
/// <seealso cref="Window.Phases" />
[Description("Represents the appearance and filtering of a MicroGDS phase")]
[DefaultProperty("ColorDefinition")]
[TypeConverter(typeof(ExpandableObjectConverter))]
public abstract class Presentation
{
	[Description("The phase's color.")]
	[Category( "Data" )]
	public abstract ColorDefinition ColorDefinition { get; set; }

	[Description("The phase fading rule.")]
	[Category( "Data" )]
	[DefaultValue(1.0)]
	public abstract double Fading { get; set; }

	[Description("The phase's inclusion list.")]
	[Category( "Data" )]
	public abstract string[] InclusionListLines { get; set; }

	[Description("The phase's inclusion list.")]
	[Category( "Data" )]
	public abstract string InclusionListText { get; set; }

	[Description("Whether the phase should be drawn only to the screen.")]
	[Category( "Data" )]
	[DefaultValue(false)]
	public abstract bool IsScreenOnly { get; set; }

	[Description("The phase's override charstyle.")]
	[Category( "Data" )]
	[DefaultValue((string) null)]
	public abstract string OverrideCharstyleName { get; set; }

	[Description("The phase's override linestyle.")]
	[Category( "Data" )]
	[DefaultValue((string) null)]
	public abstract string OverrideLinestyleName { get; set; }

	[Description("The phase's override material name.")]
	[Category( "Data" )]
	[DefaultValue((string) null)]
	public abstract string OverrideMaterialName { get; set; }

	[Description("Whether the phase should respect colors from styles.")]
	[Category( "Data" )]
	[DefaultValue(true)]
	public abstract bool RespectStyleColors { get; set; }

	[Description("Whether the phase should respect colors from primitives.")]
	[Category( "Data" )]
	[DefaultValue(true)]
	public abstract bool RespectPrimitiveColors { get; set; }

	[Description("The accessibility of the data in the phase.")]
	[Category( "Data" )]
	public abstract PhaseStatus Status { get; }

	public abstract void SetStatus(PhaseStatus status);
}

[Description("Represents a MicroGDS phase.")]
[DefaultProperty("ColorDefinition")]
public abstract class Phase : Presentation
{
	/// <summary>
	///   The label text of this Phase.
	/// </summary>
	[Description("The phase's label text.")]
	[DefaultValue("")]
	[Category( "Data" )]
	public abstract string Label { get; set; }

	
    /// <summary>
	///   The extent of this Phase.
	/// </summary>
	[Description("The phase's extent.")]
	[Category( "Data" )]
	public abstract Extent Extent { get; }



	/// <summary>
	///   The ancestor document of this Phase.
	/// </summary>
	[Description("The ancestor Document.")]
	[Category( "Data" )]
	public abstract Document   Document { get; }


	public abstract bool IsDeleted { get; }


	/// <summary>
	///   <returns>
	///   The parent window of this object.
	///   </returns>
	/// </summary>
	[Description("The parent Window.")]
	[Category( "Data" )]
	public abstract Window  Window { get; }
	

	/// <summary>
	///   Gets the link number of the layer which the phase is
	///   expecting to draw.
	/// </summary>
	/// <returns>The link number of the layer</returns>
	[Description("The link number of the layer the phase is to draw.")]
	[Category( "Data" )]
	public abstract int LayerLinkNumber { get; }



	/// <summary>
	///    Deletes this phase object.
	/// </summary>
	public abstract void Delete();





	public Phase CopyTo(Window parent, Phase placeBefore)
	{
		if (parent == null) throw new ArgumentNullException("parent");

		// The copy is placed in parent relative to placeBefore. This phase itself is not moved.
		return ((IWindowHelper) parent).CreatePhase(this, placeBefore);
	}

	/// <summary>
	///   Moves this phase into the window <c>parent</c>, in front of
	///   the phase <c>placeBefore</c>.
	/// </summary>
	/// <param name="parent">
	///   The window that this phase object will be moved under.
	/// </param>
	/// <param name="placeBefore">
	///   Move this phase in front of the phase <c>placeBefore</c> in
	///   window <c>parent</c>.
	/// </param>
	/// <exception cref="ArgumentOutOfRangeException">
	///    If <c>placeBefore</c> is not null and does not belong to
	///    <c>parent</c>.
	/// </exception>
	public void MoveTo( Window parent, Phase placeBefore )
	{
		if (parent == null) throw new ArgumentNullException("parent");

		// placeBefore must already belong to the target window, because the new position is
		// defined relative to it. A null placeBefore skips this check.
		if (placeBefore != null && placeBefore.Window != parent) throw new ArgumentOutOfRangeException("parent placeBefore");

		// Moving a phase in front of itself is a no-op. This return also keeps the phase from
		// being passed to Adopt as its own anchor.
		if (this == placeBefore) return;

		((IWindowHelper) parent).Adopt(this, placeBefore);
	}

	public abstract Layer Layer();






	/// <summary>
	///   <param name="layerLinkNumber">
	///   The layer number of the layer to be associated with the phase
	///   (through this method, or <see cref="Phase.Create"/>)
	///   </param>
	/// </summary>
	/// <seealso cref="LayerLinkNumber" />
	public abstract void SetLayerLinkNumber(int layerLinkNumber);


	/// <summary>
	///   Creates a new Phase in the specified window for the layer with the
	///   specified linkNumber.
	///   The new phase is placed relative to the specified previous phase.
	/// </summary>
	/// <param name="parent">
	///   Window which the phase is to be created in
	/// </param>
	/// <param name="placeBefore">
	///   Phase the new phase should be placed relative to
	/// </param>
	/// <param name="layerLinkNumber">
	///   Linknumber of the layer the phase is to be associated with
	/// </param>
	/// <param name="status">
	///   Status of the phase
	/// </param>
	/// <returns>
	///   The newly created phase
	/// </returns>
	public static Phase Create(Window parent, Phase placeBefore, int layerLinkNumber, PhaseStatus status)
	{
		if (parent == null) throw new ArgumentNullException("parent");

		return ((IWindowHelper) parent).CreatePhase(layerLinkNumber, status, placeBefore);
	}

	public virtual IEnumerable<P> GetPrimitives<P>( RequiredAccessibility accessibility, string objWildname ) where P : Primitive
	{
		Layer phaseLayer = Layer();

		// A phase whose layer cannot be resolved yields an empty sequence instead of throwing.
		if( phaseLayer == null )
			yield break;

		ILayerHelper layer = (ILayerHelper) phaseLayer;
		IPhaseHelper me = (IPhaseHelper) this;
		
		// The using block disposes the enumerator when iteration finishes, and also when the
		// caller stops early with break, because disposing the iterator runs the finally of the
		// using.
		using( OVPEnumerator primEnum = me.OVPEnumerator(accessibility, objWildname) )
		{
			Primitive prim = primEnum.Primitive;

			// As in PlainObj.GetPrimitives, the enumerator is advanced before the candidate is
			// yielded. The caller may therefore change the yielded primitive without losing its
			// place.
			while( prim != null )
			{
				P candidate = prim as P;
				prim = primEnum.NextPrimitive();
				
				if( candidate != null )
				    yield return candidate;
			}
		}
	}
}

/// <summary>
///   An IEnumerable collection of Phases.
/// </summary>
/// <remarks>
///   The purpose of this class is to facilitate the C#
///   'foreach (Phase phase in myWindow.Phases) ...' idiom.  
///   Note that the main reason for having PhaseCollections
///   is to permit this C# ididom.
/// </remarks>
public class PhaseCollection : IEnumerable<Phase>
{
	private Window m_parent;
	internal PhaseCollection(Window parent)
	{
		m_parent = parent;
	}
	public IEnumerator<Phase> GetEnumerator()
	{
		IWindowHelper wdw = (IWindowHelper) m_parent;

		PhaseEnumerator vueEnum = wdw.PhaseEnumerator();
		Phase vue = vueEnum.Phase;
		
		// The next phase is fetched before the current one is yielded, so the caller may delete or
		// move the yielded phase while iterating.
		while (vue != null)
		{
			Phase row = vue;
			vue = vueEnum.NextPhase();
			
			yield return row;
		}
	}
	System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
	{
		return GetEnumerator();
	}
}
	#endregion
	#region PhotoPrimitive

	public abstract class PhotoPrimitive : Primitive
	{
		[Description("The name of the linestyle in which the boundary should be drawn.")]
		[Category("Appearance")]
		[DefaultValue("")]
		public abstract string LinestyleName { get; set; }

		[Description("The boundary of the photo primitive.")]
		[Category("Appearance")]
		public abstract Polyline Polyline { get; set; }

		[Description("The location of the bottom left of the photo primitive")]
		[Category("Layout")]
		public abstract Point BottomLeft { get; }

		[Description("The location of the bottom right of the photo primitive")]
		[Category("Layout")]
		public abstract Point BottomRight { get; }

		[Description("The location of the top right of the photo primitive")]
		[Category("Layout")]
		public abstract Point TopRight { get; }

		[Description("The location of the top left of the photo primitive")]
		[Category("Layout")]
		public abstract Point TopLeft { get; }

		[Description("The View applied to the photo primitive's referred-to window.")]
		[Category("Appearance")]
		public abstract View View { get; set; }

		[Description("The document one of whose windows should be drawn in this photo.")]
		[Category("Appearance")]
		[DefaultValue((string) null)]
		public abstract Path WindowDocumentPath { get; set; }

		[Description("The name of the window to draw in this photo.")]
		[Category("Appearance")]
		[DefaultValue((string) null)]
		public abstract Path WindowPath { get; set; }

		public abstract void SetDestination(Point bottomLeft, Point bottomRight, Point topLeft);

		public static PhotoPrimitive Create(PlainObj parent, Primitive placeBefore, Path windowDocumentPath, Path windowPath, View view, Point bottomLeft, Point bottomRight, Point topLeft)
		{
			if (parent == null) throw new ArgumentNullException("parent");
			return ((IPlainObjHelper) parent).CreatePhotoPrimitive(placeBefore, windowDocumentPath, windowPath, view, bottomLeft, bottomRight, topLeft);
		}

		public static PhotoPrimitive CreateXml(PlainObj parent, Primitive placeBefore, string xml)
		{
			if (parent == null) throw new ArgumentNullException("parent");
			return ((IPlainObjHelper) parent).CreateXmlPhotoPrimitive(placeBefore, xml);
		}


		public PhotoPrimitive CopyTo(PlainObj parent, Primitive placeBefore )
		{
			if (parent == null) throw new ArgumentNullException("parent");
			
			return ((IPlainObjHelper) parent).CreatePrimitive(this, placeBefore);
		}
	}
	#endregion
	#region Plane
		
	[Serializable]
	public struct Plane : IEquatable<Plane>
	{
		private Point m_pointOnPlane;
		private Vector m_planeNormal;

		public Plane(Point p, Point q, Point r)
		{
			// The anchor point is the centroid of the three points. For example, (0,0,0), (3,0,0)
			// and (0,3,0) give (1,1,0). The normal is then taken relative to the centroid rather
			// than to any one of the inputs.
			m_pointOnPlane = new Point	(	(p.X+q.X+r.X)/3,
											(p.Y+q.Y+r.Y)/3,
											(p.Z+q.Z+r.Z)/3	);
			// The sum of the three cross products about the centroid is proportional to the
			// triangle's area vector, and it points by the right-hand rule for the order p, q, r.
			// Swapping any two points reverses the normal. Collinear or coincident points make the
			// sum zero, and its Unit is then not finite, which IsFinite reports.
			m_planeNormal = ((p-m_pointOnPlane).Cross(q-m_pointOnPlane)
							+ (q-m_pointOnPlane).Cross(r-m_pointOnPlane)
							+ (r-m_pointOnPlane).Cross(p-m_pointOnPlane)).Unit;
		}
		

		public Plane( Vector n, Point p )
		{
			m_pointOnPlane = p;
			m_planeNormal = n.Unit;
		}


		/// <summary>
		///     Returns whether the normal vector and the point on the plane are both finite.
		///     This may be false if the plane is contructed from three colinear points, or if
		///     one of the points has a coordinate value of <see cref="Double.PositiveInfinity"/>.
		/// </summary>
		public bool IsFinite => m_planeNormal.IsFinite && m_pointOnPlane.IsFinite;


		/// <summary>
		/// The same anchor point is kept and the normal is flipped. Every signed distance changes
		/// sign.
		/// </summary>
		public Plane Reverse => new Plane( -1 * m_planeNormal, m_pointOnPlane );


		/// <returns>
		///     A unit vector normal to this plane
		/// </returns>
		public Vector Normal => m_planeNormal;

		
		public Point PointOnPlane => m_pointOnPlane;
		
		/// <summary>
		///   Returns the distance of the plane from the point <c>(0,0,0)</c>
		/// </summary>
		public double DistanceFromOrigin => m_planeNormal.Dot(m_pointOnPlane - new Point(0, 0, 0));

		#region infrastructure
		public bool Equals(Plane other)
		{
			return this == other;
		}
		
		/// <summary>
		///     Determines whether the specified <see cref="System.Object" />
		///     is equal to this instance.
		/// </summary>
		/// <param name="obj">
		///     The <see cref="System.Object" /> to compare with this instance.
		/// </param>
		/// <returns>
		///     true if the specified <see cref="System.Object" />
		///     is equal to this instance; otherwise, false.
		/// </returns>
		public override bool Equals( object obj )
		{
			return obj is Plane && this == (Plane) obj;
		}
		
		/// <summary>
		///     Returns a hash code for this instance.
		/// </summary>
		/// <returns>
		///     A hash code for this instance, suitable for use in
		///     hashing algorithms and data structures like a hash table.
		/// </returns>
		public override int GetHashCode()
		{
			// The hash combines the same two fields that == compares, so equal planes always hash
			// equally.
			return m_planeNormal.GetHashCode() ^ m_pointOnPlane.GetHashCode();
		}
		
		
		public override string ToString()
		{
            // The list separator comes from the current culture, so the text varies between
            // locales and is unsuitable for parsing back.
            string sep = CultureInfo.CurrentCulture.TextInfo.ListSeparator;

			return '(' + Normal.ToString() + sep + PointOnPlane.ToString() + ')';
		}
		
		///<summary>
		///    Apply == to points and directions.
		///</summary>
		public static bool operator==(Plane a, Plane b)
		{
			return a.m_pointOnPlane == b.m_pointOnPlane
				&& a.m_planeNormal == b.m_planeNormal;
		}
		
		
		///<summary>
		///    Apply != to points and directions.
		///</summary>
		public static bool operator!=(Plane left, Plane right)
		{
			return !(left == right);
		}
		#endregion infrastructure

		/// <summary>
		/// The value is signed: positive on the side the normal points to, and zero on the plane.
		/// It is meaningful only when the normal is a finite unit vector.
		/// </summary>
		public double DistanceTo(Point p) => m_planeNormal.Dot(p - m_pointOnPlane); 
		/// <summary>
		/// The point is moved along the normal by its signed distance. For example, plane z=2 with
		/// normal (0,0,1) maps (1,1,5) to (1,1,2).
		/// </summary>
		public Point Project(Point p) => p - m_planeNormal * DistanceTo(p);
		/// <summary>
		/// This is the component from the plane to p along the normal. It equals p minus
		/// Project(p).
		/// </summary>
		public Vector VectorTo(Point p) => m_planeNormal * DistanceTo(p);
	}
	#endregion
}
