using System;

namespace Dravarel.Adk.UI
{
	/// <summary>
	/// A class identifying the MicroGDS graphical unit of interest.
	/// </summary>
	public class Hit
	{
        #region Public Member Functions

		/// <summary>
		/// The document hit.
		/// </summary>
		public Document	Document { get { return m_document; } }
		
		/// <summary>
		/// Describes the type of Layer/Obj/Primitive hierarchy that was hit.
		/// </summary>
		public HitGeometry	HitGeometry { get { return m_hitGeometry; } }
    
		/// <summary>
		/// Builds the shared exception text that names the property and the HitGeometry flag that
		/// is missing.
		/// </summary>
		private static string message(string propertyName, HitGeometry geometry)
		{
			return String.Format("Hit.{0} property not valid because HitGeometry does not include {1}.", 
				propertyName, geometry);
		}
		
		/// <summary>
		/// The document position that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.Document</value>
		/// </summary>
		public Point	Position
		{
			get 
			{ 
				// Each accessor needs every bit of its flag to be set, not just any overlapping
				// bit.
				if((m_hitGeometry & HitGeometry.Position) != HitGeometry.Position)
					throw new InvalidOperationException(message("Position", HitGeometry.Position));
				return m_position;
			}
		}
    
		/// <summary>
		/// The layer that was hit or the layer that the hit object is on.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.Layer</value>
		/// </summary>
		public Layer	Layer
		{
            get 
            {
                if((m_hitGeometry & HitGeometry.Layer) != HitGeometry.Layer)
					throw new InvalidOperationException(message("Layer", HitGeometry.Layer));
                return m_layer;
            }
		}

		/// <summary>
		/// The object that was hit or the object that the hit primitive is in.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.Obj</value>
		/// </summary>
		public Obj		Obj
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.Obj) != HitGeometry.Obj)
					throw new InvalidOperationException(message("Obj", HitGeometry.Obj));
				return m_object;
			}
		}
    
		/// <summary>
		/// The primitive that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.Primitive</value>
		/// </summary>
		public Primitive	Primitive
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.Primitive) != HitGeometry.Primitive)
					throw new InvalidOperationException(message("Primitive", HitGeometry.Primitive));
				return m_primitive;
			}
		}
    
		/// <summary>
		/// The line primitive that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.LinePrimitive</value>
		/// </summary>
		public LinePrimitive	LinePrimitive
		{
			get
			{ 
				if((m_hitGeometry & HitGeometry.LinePrimitive) != HitGeometry.LinePrimitive)
					throw new InvalidOperationException(message("LinePrimitive", HitGeometry.LinePrimitive));
				// The flag check comes before the cast. If the flag is set but the primitive has
				// another type, the cast throws InvalidCastException.
				return (LinePrimitive)m_primitive;
			}
		}
    
		/// <summary>
		/// The vertex that was hit in a line primitive or polygon.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.LineVertexNumber</value>
		/// </summary>
		public int LineVertexNumber
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.LineVertexNumber) != HitGeometry.LineVertexNumber)
					throw new InvalidOperationException(message("LineVertexNumber", HitGeometry.LineVertexNumber));
				// One index field serves vertex, segment, edge and face numbers across all
				// primitive kinds. Its meaning depends on which HitGeometry flag is set.
				return m_index;
			}
		}
    
		/// <summary>
		/// The segment that was hit in a line primitive or polygon.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.LineSegmentNumber</value>
		/// </summary>
		public int LineSegmentNumber
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.LineSegmentNumber) != HitGeometry.LineSegmentNumber)
					throw new InvalidOperationException(message("LineSegmentNumber", HitGeometry.LineSegmentNumber));
				return m_index;
			}
		}
    
		/// <summary>
		/// The distance along the segment that was hit in a line primitive or polygon.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.LineSegmentPosition</value>
		/// </summary>
		public double LineSegmentDistanceAlong
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.LineSegmentPosition) != HitGeometry.LineSegmentPosition)
					throw new InvalidOperationException(message("LineSegmentPosition", HitGeometry.LineSegmentPosition));
				// One distance field serves the line, clump-edge, raster, OLE and photo positions
				// alike.
				return m_distance;
			}
		}
    
		/// <summary>
		/// The clump primitive that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.ClumpPrimitive</value>
		/// </summary>
		public ClumpPrimitive ClumpPrimitive
		{
			get { 
				if((m_hitGeometry & HitGeometry.ClumpPrimitive) != HitGeometry.ClumpPrimitive)
					throw new InvalidOperationException(message("ClumpPrimitive", HitGeometry.ClumpPrimitive));
				return (ClumpPrimitive)m_primitive;
			}
		}
    
		/// <summary>
		/// The clump vertex that was hit in a clump primitive.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.ClumpVertexNumber</value>
		/// </summary>
		public int ClumpVertexNumber
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.ClumpVertexNumber) != HitGeometry.ClumpVertexNumber)
					throw new InvalidOperationException(message("ClumpVertexNumber", HitGeometry.ClumpVertexNumber));
				return m_index;
			}
		}
    
		/// <summary>
		/// The vertex number of the first vertex of the edge that was hit in a clump primitive.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.ClumpEdgeNumber</value>
		/// </summary>
		public int ClumpEdgeNumber
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.ClumpEdgeNumber) != HitGeometry.ClumpEdgeNumber)
					throw new InvalidOperationException(message("ClumpEdgeNumber", HitGeometry.ClumpEdgeNumber));
				return m_index;
			}
		}
    
		/// <summary>
		/// The face that was hit in a clump primitive.  Referred to by the
		/// index of the vertex at which the face begins.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.ClumpFaceNumber</value>
		/// </summary>
		public int ClumpFaceNumber
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.ClumpFaceNumber) != HitGeometry.ClumpFaceNumber)
					throw new InvalidOperationException(message("ClumpFaceNumber", HitGeometry.ClumpFaceNumber));
				return m_index;
			}
		}
    
		/// <summary>
		/// The distance along the edge that was hit in a clump primitive.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.ClumpEdgePosition</value>
		/// </summary>
		public double ClumpEdgeDistanceAlong
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.ClumpEdgePosition) != HitGeometry.ClumpEdgePosition)
					throw new InvalidOperationException(message("ClumpEdgePosition", HitGeometry.ClumpEdgePosition));
				return m_distance;
			}
		}
    
		/// <summary>
		/// The text primitive that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.TextPrimitive</value>
		/// </summary>
		public TextPrimitive	TextPrimitive
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.TextPrimitive) != HitGeometry.TextPrimitive)
					throw new InvalidOperationException(message("TextPrimitive", HitGeometry.TextPrimitive));
				return (TextPrimitive)m_primitive;
			}
		}
    
		/// <summary>
		/// The justification point of the text primitive that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.TextJustification</value>
		/// </summary>
		public Justification		TextJustification
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.TextJustification) != HitGeometry.TextJustification)
					throw new InvalidOperationException(message("TextJustification", HitGeometry.TextJustification));
				return m_textjustification;
			}
		}

		/// <summary>
		/// The raster primitive that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.RasterPrimitive</value>
		/// </summary>
		public RasterPrimitive	RasterPrimitive
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.RasterPrimitive) != HitGeometry.RasterPrimitive)
					throw new InvalidOperationException(message("RasterPrimitive", HitGeometry.RasterPrimitive));
				return (RasterPrimitive)m_primitive;
			}
		}
    
		/// <summary>
		/// The raster primitive's three way corner that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.RasterVertexNumber</value>
		/// </summary>
		public int RasterVertexNumber
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.RasterVertexNumber) != HitGeometry.RasterVertexNumber)
					throw new InvalidOperationException(message("RasterVertexNumber", HitGeometry.RasterVertexNumber));
				return m_index;
			}
		}
    
		/// <summary>
		/// The raster primitive's diagonal that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.RasterSegmentNumber</value>
		/// </summary>
		public int RasterSegmentNumber
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.RasterSegmentNumber) != HitGeometry.RasterSegmentNumber)
					throw new InvalidOperationException(message("RasterSegmentNumber", HitGeometry.RasterSegmentNumber));
				return m_index;
			}
		}
    
		/// <summary>
		/// The distance along the raster diagonal that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.RasterSegmentPosition</value>
		/// </summary>
		public double RasterSegmentDistanceAlong
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.RasterSegmentPosition) != HitGeometry.RasterSegmentPosition)
					throw new InvalidOperationException(message("RasterSegmentPosition", HitGeometry.RasterSegmentPosition));
				return m_distance;
			}
		}

		/// <summary>
		/// The OLE primitive that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.OlePrimitive</value>
		/// </summary>
		public OlePrimitive OlePrimitive
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.OlePrimitive) != HitGeometry.OlePrimitive)
					throw new InvalidOperationException(message("OlePrimitive", HitGeometry.OlePrimitive));
				return (OlePrimitive)m_primitive;
			}
		}
    
		/// <summary>
		/// The OLE primitive's three way corner that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.OleVertexNumber</value>
		/// </summary>
		public int OleVertexNumber
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.OleVertexNumber) != HitGeometry.OleVertexNumber)
					throw new InvalidOperationException(message("OleVertexNumber", HitGeometry.OleVertexNumber));
				return m_index;
			}
		}
    
		/// <summary>
		/// The OLE primitive's diagonal that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.OleSegmentNumber</value>
		/// </summary>
		public int OleSegmentNumber
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.OleSegmentNumber) != HitGeometry.OleSegmentNumber)
					throw new InvalidOperationException(message("OleSegmentNumber", HitGeometry.OleSegmentNumber));
				return m_index;
			}
		}
    
		/// <summary>
		/// The distance along the OLE diagonal that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.OleSegmentPosition</value>
		/// </summary>
		public double OleSegmentDistanceAlong
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.OleSegmentPosition) != HitGeometry.OleSegmentPosition)
					throw new InvalidOperationException(message("OleSegmentPosition", HitGeometry.OleSegmentPosition));
				return m_distance;
			}
		}

		/// <summary>
		/// The photo primitive that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.PhotoPrimitive</value>
		/// </summary>
		public PhotoPrimitive	PhotoPrimitive
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.PhotoPrimitive) != HitGeometry.PhotoPrimitive)
					throw new InvalidOperationException(message("PhotoPrimitive", HitGeometry.PhotoPrimitive));
				return (PhotoPrimitive)m_primitive;
			}
		}
    
		/// <summary>
		/// The photo primitive's three way corner that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.PhotoVertexNumber</value>
		/// </summary>
		public int PhotoVertexNumber
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.PhotoVertexNumber) != HitGeometry.PhotoVertexNumber)
					throw new InvalidOperationException(message("PhotoVertexNumber", HitGeometry.PhotoVertexNumber));
				return m_index;
			}
		}
    
		/// <summary>
		/// The photo primitive's diagonal that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.PhotoSegmentNumber</value>
		/// </summary>
		public int PhotoSegmentNumber
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.PhotoSegmentNumber) != HitGeometry.PhotoSegmentNumber)
					throw new InvalidOperationException(message("PhotoSegmentNumber", HitGeometry.PhotoSegmentNumber));
				return m_index;
			}
		}
    
		/// <summary>
		/// The distance along the Photo diagonal that was hit.
		/// 
		/// <value>Hit.HitGeometry does not include HitGeometry.PhotoSegmentPosition</value>
		/// </summary>
		public double PhotoSegmentDistanceAlong
		{
			get 
			{ 
				if((m_hitGeometry & HitGeometry.PhotoSegmentPosition) != HitGeometry.PhotoSegmentPosition)
					throw new InvalidOperationException(message("PhotoSegmentPosition", HitGeometry.PhotoSegmentPosition));
				return m_distance;
			}
		}

		/// <summary> 
		/// How the coordinates were snapped to.
		/// </summary>
		public SnapType SnapType { get { return m_snapType; } }

		/// <summary>
		/// The arc, for line, normal and tangent snaps.
		/// <value>Hit.HitGeometry does not include HitGeometry.Position
		/// or SnapType is inappropriate</value>
		/// </summary>
		public Arc Arc
        {
            get
            {
                // Arc is available only when a position exists and the snap is a Line, Normal or
                // Tangent snap. Any other snap type throws, even when a position is present.
                if((m_hitGeometry & HitGeometry.Position) != HitGeometry.Position
                    || (m_snapType != SnapType.Line
                    && m_snapType != SnapType.Normal
                    && m_snapType != SnapType.Tangent))
                    throw new InvalidOperationException("Hit.Arc not valid because HitGeometry.Position not defined"
                        + " or SnapType inappropriate.");
                return m_arc;
            }
		}
		#endregion
        #region Private and Protected Members
        public Hit(Document document,
						HitGeometry		hitGeometry,
						SnapType		snapType,
						Point			point,
						Arc				arc,
						Layer			layer,
						Obj				obj,
						Primitive		primitive,
						int				index,
						double			distance,
                        Justification   textjust )
			{
				// All fields are assigned before validation. If validation fails, the partly built
				// object is discarded along with the exception.
				m_document = document;
				m_hitGeometry = hitGeometry;
        
				// A hit that carries both Layer and Obj also gets the LayerLike flag. The checks
				// below test the caller's original flags, not this augmented value.
				if((hitGeometry & (HitGeometry.Layer|HitGeometry.Obj)) == (HitGeometry.Layer|HitGeometry.Obj))
					m_hitGeometry = hitGeometry|HitGeometry.LayerLike;

				m_snapType = snapType;
				m_position = point;
				m_arc = arc;
				m_layer = layer;
				m_object = obj;
				m_primitive = primitive;
				m_index = index;
				m_distance = distance;
				m_textjustification = textjust;

				// A hit with a Position flag needs a finite point. Infinite or NaN coordinates are
				// rejected.
				if((hitGeometry & HitGeometry.Position) == HitGeometry.Position 
					&& !point.IsFinite )
					throw new ArgumentOutOfRangeException("point");

				if((hitGeometry & HitGeometry.Layer) == HitGeometry.Layer 
					&& layer == null)
					throw new ArgumentNullException("layer");
        
				if((hitGeometry & HitGeometry.Obj) == HitGeometry.Obj 
					&& obj == null)
					throw new ArgumentNullException("obj");
        
				if((hitGeometry & HitGeometry.Primitive) == HitGeometry.Primitive 
					&& primitive == null)
					throw new ArgumentNullException("primitive");
			}
        
		private Document	m_document;
		private HitGeometry	m_hitGeometry;
		private SnapType	m_snapType;
		private Point		m_position;
		private Arc			m_arc;
		private Layer		m_layer;
		private Obj			m_object;
		private Primitive	m_primitive;
		private int			m_index;
		private double		m_distance;
		private Justification		m_textjustification;
        #endregion
	}
}
