using System.Collections.Generic;
using System.Globalization;

// Profiles and Sweeps for Volumes
namespace Dravarel.Adk.Sweepers
{
	#region Profile
	/// <summary>
	/// A Profile is a 2D shape to a SweepPath's 3D path: a polygon with
	/// line-fairing information attached at the vertices.
	/// </summary>
	public class Profile : System.Collections.Generic.IEnumerable<Profile.Vertex>
	{
		/// <summary>
		/// One vertex of a Profile
		/// </summary>
		public struct Vertex : System.IEquatable<Vertex>
		{
			Point m_pt;
			bool m_smooth;
			int m_tag;

			public Vertex(Point p, bool smooth, int tag)
			{
				m_pt = p;
				m_smooth = smooth;
				m_tag = tag;
			}

			public Point Point { get { return m_pt; } }
			public bool IsSmooth { get { return m_smooth; } }
			public int SweptTag { get { return m_tag; } }

			/// <summary>
			/// Compares points only. Smoothness and tag are ignored, and IsClosedAround relies on
			/// this to detect a closed profile.
			/// </summary>
			public static bool Compare(Vertex a, Vertex b)
			{ return a.m_pt == b.m_pt; }

			public static bool operator ==(Vertex a, Vertex b)
			{
				return Compare(a, b)
					&& a.m_smooth == b.m_smooth
					&& a.m_tag == b.m_tag;
			}

			public static bool operator !=(Vertex left, Vertex right)
			{
				return !(left == right);
			}

			public bool Equals(Vertex other)
			{ return this == other; }

			public override bool Equals(object obj)
			{
			  return obj is Vertex && this == (Vertex)obj;
			}

			public override int GetHashCode()
			{
				return m_pt.GetHashCode() ^ m_smooth.GetHashCode() ^ m_tag.GetHashCode();
			}

			public override string ToString()
			{
				var listSeparator = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator;

				return "(" + m_pt.ToString() + listSeparator + m_smooth.ToString() + listSeparator + m_tag.ToString() + ")";
			}
		}

		/// <summary>
		/// The Point/Smooth/Tag values are zipped together by position in an enumeration for corresponding items.
		/// </summary>
		/// <param name="pts">vertices of profile</param>
		/// <param name="smooths">applies to each vertex</param>
		/// <param name="tags">surface tag of each vertex</param>
		public Profile(IEnumerable<Point> pts, IEnumerable<bool> smooths, IEnumerable<int> tags)
		{
			Set(pts, smooths, tags);
		}

		public Profile(IEnumerable<Point> pts, IEnumerable<bool> smooths)
		{
			Set(pts, smooths, null);
		}

		public Profile(IEnumerable<Point> pts)
		{
			Set(pts, null, null);
		}

		public Profile(params Point[] pts)
		{
			Set(pts, null, null);
		}

		/// <summary>
		/// Vertices are taken as given. The list is not length-checked, the profile is left open
		/// (m_closeAround stays false) and NumTags stays 0.
		/// </summary>
		public Profile(IEnumerable<Vertex> pts)
		{
			m_vertices = new List<Vertex>();
			m_vertices.InsertRange(0, pts);
		}

		public Profile(Polyline line, FacetBy facetBy)
		{
			// 0.01 is passed as the tangency angle tolerance.
			SMath.FacetLine(line, facetBy, 0.01, out List<Point> pts, out List<bool> smooths, out List<int> tags);
			Set(pts, smooths, tags);
		}

		public Profile(Polyline line, FacetBy facetBy, double tangencyAngleTol)
		{
			SMath.FacetLine(line, facetBy, tangencyAngleTol, out List<Point> pts, out List<bool> smooths, out List<int> tags);
			Set(pts, smooths, tags);
		}

		/// <summary>
		/// Returns/sets one of the Profile vertices
		/// </summary>
		/// <param name="i">between 0 and Count</param>
		/// <returns></returns>
		public Vertex this[int i]
		{
			get
			{ return m_vertices[i]; }
			set
			{ m_vertices[i] = value; }
		}

		public int Count
		{
			get
			{ return m_vertices.Count; }
		}

		/// <summary>
		/// In addition to being flagged closed, the first and the last points must be equal, 
		/// with more than 2 points in total.
		/// </summary>
		public bool IsClosedAround
		{
			get
			{ return m_closeAround && Count > 2 && Vertex.Compare(m_vertices[0], m_vertices[Count - 1]); }
		}

		public int NumTags
		{
			get { return m_numTags; }
		}

		/// <summary>
		/// Makes the polygon "open," no matter what the first
		/// and last points are.
		/// </summary>
		public void OpenAround()
		{
			m_closeAround = false;
		}

		#region Private

		/// <summary>
		/// Returns the largest tag and not a count. If every tag is 0 or less, the result is 0.
		/// </summary>
		static int CountTags(List<Vertex> vv)
		{
			int maxTag = 0;
			foreach (Vertex v in vv)
			{
				if (v.SweptTag > maxTag)
				{
					maxTag = v.SweptTag;
				}
			}

			return maxTag;
		}

		void Set(IEnumerable<Point> pts, IEnumerable<bool> smooths, IEnumerable<int> tags)
		{
			IEnumerator<Point> pointsList = pts.GetEnumerator();
			IEnumerator<bool> smoothList = smooths == null ? null : smooths.GetEnumerator();
			IEnumerator<int> tagList = tags == null ? null : tags.GetEnumerator();

			m_vertices = new List<Vertex>();

			// Without explicit tags, each vertex that is not smooth starts a new tag, while smooth
			// vertices share the current one. For example, smooths F,T,F give tags 2,2,3.
			int base_tag = 1;
			bool smooth = false;
			// The non-short-circuit & advances every enumerator on each pass, so the length check
			// that follows can see an input that is longer than the others.
			while (pointsList.MoveNext() & (smoothList == null || smoothList.MoveNext()) & (tagList == null || tagList.MoveNext()))
			{
				if (smoothList != null)
				{
					smooth = smoothList.Current;
				}

				if (tagList != null)
				{
					base_tag = tagList.Current;

				}
				else if (!smooth)
				{
					base_tag++;
				}

				m_vertices.Add(new Vertex(pointsList.Current, smooth, base_tag));
			}

			// Any list left with items after the loop means the lengths differ.
			if (pointsList.MoveNext() || smoothList != null && smoothList.MoveNext() || tagList != null && tagList.MoveNext())
			{
				throw new System.InvalidOperationException("Profile points and smooths must have same length");
			}
			if (m_vertices.Count < 2)
			{
				throw new System.ArgumentOutOfRangeException("A Profile requires at least 2 Vertices");
			}
			// A profile built from points is flagged closed. IsClosedAround is still true only
			// when the first and last points are equal and there are more than 2 of them.
			m_closeAround = true;
			m_numTags = CountTags(m_vertices);
		}

		#endregion

		#region IEnumerable<Vertex> Members

		public IEnumerator<Vertex> GetEnumerator()
		{
			return m_vertices.GetEnumerator();
		}

		#endregion

		#region IEnumerable Members

		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return m_vertices.GetEnumerator();
		}

		#endregion

		#region Fields
		List<Vertex> m_vertices;
		bool m_closeAround;
		int m_numTags;
		#endregion
	}
	#endregion

	#region SweepPath
	/// <summary>
	/// A SweepPath is a sequence of stages, each a mitre plane with a Scale value.
	/// 
	/// There must be at least two stages in a path. If there
	/// are two, the path is open.
	/// If there are three or more, the path may be "closed",
	/// provided the first and last stages are identical.
	/// </summary>
	public class SweepPath : IEnumerable<SweepPath.Stage>
	{
		#region SweepPath.Stage
		/// <summary>
		/// A stage of a SweepPath: combines a Plane with a Scale. The Plane is
		/// made up of the Mitre and a Point, the last of which is the 
		/// coordinate of center of scaling, the center of an equiscale affinity.
		/// </summary>
		public struct Stage : System.IEquatable<Stage>
		{
			public Stage(Plane mitre, double scale, bool smooth, int baseTag)
			{ m_plane = mitre; m_scale = scale; m_smooth = smooth; m_baseTag = baseTag; }

			public bool IsSmooth
			{ get { return m_smooth; } }
			public int BaseTag
			{ get { return m_baseTag; } }

			public Plane Plane
			{ get { return m_plane; } }

			public Point Point
			{ get { return m_plane.PointOnPlane; } }

			public double Scale
			{ get { return m_scale; } }

			public Point ToPlane(Point p, Vector along)
			{
				// project p onto the mitre plane along the given direction
				double cosine = along.Dot(m_plane.Normal);
				// Distance to the plane divided by the cosine gives the slant length along the
				// direction. A direction parallel to the plane makes the cosine 0.
				Vector pq = along * m_plane.DistanceTo(p) / cosine;

				return p - pq;
			}

			/// <summary>
			/// Uniform scaling about the plane's point: a point 2 units away at scale 1.5 ends up 3
			/// units away.
			/// </summary>
			public Point ToScale(Point p)
			{ return (p - m_plane.PointOnPlane) * m_scale + m_plane.PointOnPlane; }

			/// <summary>
			/// The base tag is left out, so stages that differ only in tag still count as the same
			/// for closing a path.
			/// </summary>
			public static bool Compare(Stage a, Stage b)
			{
				return a.m_plane == b.m_plane
					&& a.m_scale == b.m_scale
					&& a.m_smooth == b.m_smooth;
			}

			public static bool operator ==(Stage a, Stage b)
			{
				return Compare(a, b)
					&& a.m_baseTag == b.m_baseTag;
			}

			public static bool operator !=(Stage left, Stage right)
			{
				return !(left == right);
			}

			public override bool Equals(object obj)
			{
			  return obj is Stage && this == (Stage)obj;
			}

			public override int GetHashCode()
			{
				return m_plane.GetHashCode() ^ m_scale.GetHashCode() ^ m_smooth.GetHashCode() ^ m_baseTag.GetHashCode();
			}

			public override string ToString()
			{
				var listSeparator = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator;

				return "(" + m_plane.ToString() + listSeparator + m_scale.ToString() + listSeparator + m_smooth.ToString() + listSeparator + m_baseTag.ToString() + ")";
			}

			#region IEquatable<Stage> Members

			public bool Equals(Stage other)
			{
				return this == other;
			}

			#endregion

			Plane m_plane;
			double m_scale;
			bool m_smooth;
			int m_baseTag;
		}
		#endregion

		/// <summary>
		/// Builds a path from the given stages.
		/// </summary>
		/// <param name="startAxes">axes of the profile at the start of the path</param>
		/// <param name="stages">stages of the path</param>
		public SweepPath(Axes startAxes, IEnumerable<Stage> stages)
		{
			// Doesn't clone anything
			m_path = new List<Stage>();
			// Stages are copied into a new list, but each Stage is a struct, so the caller's
			// collection is not shared.
			m_path.InsertRange(0, stages);
			if (m_path.Count < 2) { throw new System.ArgumentOutOfRangeException("A SweepPath requires at least 2 Stages."); }
			m_toStartAxes = new Transformation(startAxes, new Axes());
			m_closeAlong = true;
		}

		public SweepPath(Axes startAxes, params Stage[] stages)
		{
			// Doesn't clone anything
			m_path = new List<Stage>();
			m_path.InsertRange(0, stages);
			if (m_path.Count < 2) { throw new System.ArgumentOutOfRangeException("A SweepPath requires at least 2 Stages."); }
			m_toStartAxes = new Transformation(startAxes, new Axes());
			m_closeAlong = true;
		}

		public SweepPath(Axes startAxes, Polyline path, FacetBy facetBy, int nProfileTags)
		{
			double distTol = 0.01;
			double fineness = 1;
			double angleSmoothFactor = 1;

			List<Point> linepts;
			List<bool> smooths;
			List<int> tags;
			SMath.FacetLine(path, facetBy, distTol, out linepts, out smooths, out tags);
			List<Vector> mitres;
			List<double> scales;
			SMath.FacetPath(path, facetBy, fineness, angleSmoothFactor, out mitres, out scales);
			Set(startAxes, linepts, mitres, scales, smooths, nProfileTags);
		}


		public SweepPath(Axes startAxes, Polyline path, FacetBy facetBy, double tangencyAngleTol, int nProfileTags)
		{
			double fineness = 1;
			double angleSmoothFactor = 1;

			List<Point> linepts;
			List<bool> smooths;
			List<int> tags;
			SMath.FacetLine(path, facetBy, tangencyAngleTol, out linepts, out smooths, out tags);
			List<Vector> mitres;
			List<double> scales;
			SMath.FacetPath(path, facetBy, fineness, angleSmoothFactor, out mitres, out scales);
			Set(startAxes, linepts, mitres, scales, smooths, nProfileTags);
		}

		public SweepPath(Axes startAxes, double s0, double s1, Polyline path, FacetBy facetBy, int nProfileTags)
		{
			double distTol = 0.01;

			List<Point> linepts;
			List<bool> smooths;
			List<int> tags;
			SMath.FacetLine(path, facetBy, distTol, out linepts, out smooths, out tags);
			List<Vector> mitres;
			List<double> scales;
			SMath.FacetPath(path, facetBy, s0, s1, out mitres, out scales);
			Set(startAxes, linepts, mitres, scales, smooths, nProfileTags);
		}


		public SweepPath(Axes startAxes, double s0, double s1, Polyline path, FacetBy facetBy, double tangencyAngleTol, int nProfileTags)
		{
			List<Point> linepts;
			List<bool> smooths;
			List<int> tags;
			SMath.FacetLine(path, facetBy, tangencyAngleTol, out linepts, out smooths, out tags);
			List<Vector> mitres;
			List<double> scales;
			SMath.FacetPath(path, facetBy, s0, s1, out mitres, out scales);
			Set(startAxes, linepts, mitres, scales, smooths, nProfileTags);
		}

		/// <summary>
		/// Returns/sets one of the Stages of the Path
		/// </summary>
		/// <param name="i">between 0 and Count</param>
		/// <returns></returns>
		public Stage this[int i]
		{
			get
			{ return m_path[i]; }
			set
			{ m_path[i] = value; }
		}

		public int Count
		{
			get
			{ return m_path.Count; }
		}

		/// <summary>
		/// in addition to the Closed property, the first and last stages must be identical.
		/// </summary>
		public bool IsClosedAlong
		{
			get
			{ return m_closeAlong && Count > 2 && Stage.Compare(m_path[0], m_path[Count - 1]); }
			set
			{ m_closeAlong = value; }
		}

		public int NumTags
		{
			// An open path adds 2 tags, which matches the two cap tags, and a closed path adds
			// none.
			get
			{ return m_numTags + (IsClosedAlong ? 0 : 2); }
		}

		/// <summary>
		/// Projects a point into the plane of the mitre of the given stage.
		/// ToScale below scales the point about the center of that stage.
		/// </summary>
		/// <param name="pp">point to project</param>
		/// <param name="iStage">index of the stage</param>
		/// <returns>projected point</returns>
		public Point ToPlane(Point pp, int iStage)
		{
			if (iStage == 0)
			{
				// Only the first stage brings the profile point into the start axes. Later stages
				// take the point already projected by the stage before.
				pp *= m_toStartAxes;
			}

			// For each stage, project the point p into the plane of the stage's
			// mitre, along the track from the last mitre. The first stage is
			// projected along the Z axis of the start axes.
			Vector along = iStage > 0
							? m_path[iStage].Point - m_path[iStage - 1].Point
							: new Vector(0, 0, 1) * m_toStartAxes;
			return m_path[iStage].ToPlane(pp, along);
		}

		public Point ToScale(Point pp, int iStage)
		{
			return m_path[iStage].ToScale(pp);
		}
		#region Private

		void Set(Axes startAxes, IEnumerable<Point> pts, IEnumerable<Vector> mitres, IEnumerable<double> scales, IEnumerable<bool> smooths, int nProfileTags)
		{
			IEnumerator<Point> pointsList = pts.GetEnumerator();
			IEnumerator<Vector> mitreList = mitres.GetEnumerator();
			IEnumerator<double> scaleList = scales.GetEnumerator();
			IEnumerator<bool> smoothList = smooths == null ? null : smooths.GetEnumerator();

			m_path = new List<Stage>();
			int base_tag = 0;
			bool smooth = false;
			// The & operator advances every list on each pass, for the same reason as in
			// Profile.Set.
			while (pointsList.MoveNext() & mitreList.MoveNext() & scaleList.MoveNext() & (smoothList == null || smoothList.MoveNext()))
			{
				if (smoothList != null)
				{
					smooth = smoothList.Current;
				}
				// The first stage keeps tag 0. After that, each stage that is not smooth moves the
				// base up by the profile's tag count, for example 0,4,8 with 4 profile tags.
				if (!smooth && m_path.Count != 0)
				{
					base_tag += nProfileTags;
				}

				m_path.Add(new Stage(new Plane(mitreList.Current, pointsList.Current), scaleList.Current, smooth, base_tag));
			}

			// Because of smoothList == null, this condition is true whenever there are no smooths,
			// so a path built with null smooths throws here.
			if (pointsList.MoveNext() || mitreList.MoveNext() || scaleList.MoveNext() || smoothList == null || smoothList.MoveNext())
			{
				throw new System.InvalidOperationException("SweepPath lists must have same length");
			}
			// When the last stage is smooth, one more profile's worth of tags is counted past the
			// final base.
			m_numTags = m_path[m_path.Count - 1].IsSmooth ? base_tag + nProfileTags : base_tag;
			m_closeAlong = true;
			m_toStartAxes = new Transformation(startAxes, new Axes());
		}

		#endregion

		#region IEnumerable<Stage> Members

		public IEnumerator<Stage> GetEnumerator()
		{
			return m_path.GetEnumerator();
		}

		#endregion

		#region IEnumerable Members

		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return m_path.GetEnumerator();
		}

		#endregion

		#region Fields
		/// <summary>
		/// Holds the stages of the path
		/// </summary>
		List<Stage> m_path;

		/// <summary>
		/// Transformation that gets all the points into the start axes.
		/// </summary>
		Transformation m_toStartAxes;

		bool m_closeAlong;
		int m_numTags;
		#endregion
	}
	#endregion

	#region Sweeper
	public class Sweeper : ISweep, ISurfaceBuilder
	{
		#region ISurfaceBuilder

		protected SweepPath m_path;
		protected Profile m_profile;
		protected bool m_solid;

		public Sweeper(SweepPath path, Profile profile, bool solid)
		{
			m_path = path;
			m_profile = profile;
			m_solid = solid;
		}

		public SweepPath SweepPath
		{
			get
			{ return m_path; }
		}

		public Profile Profile
		{
			get
			{ return m_profile; }
		}

		public bool IsSolid
		{
			get { return m_solid; }
		}

		/// <summary>
		/// Profiles and paths are changed in place, and a sweep that shares a profile with another
		/// is shifted again. sweeps is enumerated twice, so it must yield the same sequence both
		/// times.
		/// </summary>
		public static void SetSurfaceTags(IEnumerable<Sweeper> sweeps)
		{
			// push bases of the profiles around by the upper bound of the
			// entire set of sweeps
			int deltaTag = 0;
			foreach (Sweeper sweep in sweeps)
			{
				Profile profile = sweep.Profile;
				for (int i = 0; i < profile.Count; i++)
				{
					Profile.Vertex vertex = profile[i];
					profile[i] = new Profile.Vertex(vertex.Point, vertex.IsSmooth, vertex.SweptTag + deltaTag);
				}

				deltaTag += profile.NumTags;
			}

			// within a sweep's path, each stage that is not smooth raises the
			// base tag of the following stages by the total profile tag count
			Sweeper lastSweep = null;
			foreach (Sweeper sweep in sweeps)
			{
				// Skips only when the same sweep appears twice in a row.
				if (sweep != lastSweep)
				{
					SweepPath path = sweep.SweepPath;
					int baseTag = 0;
					for (int i = 0; i < path.Count; i++)
					{
						SweepPath.Stage stage = path[i];
						path[i] = new SweepPath.Stage(stage.Plane, stage.Scale, stage.IsSmooth, baseTag);
						if (!stage.IsSmooth)
						{
							// The step is the total tag count of every profile, so tag ranges from
							// different stages never overlap.
							baseTag += deltaTag;
						}
					}
				}

				lastSweep = sweep;
			}
		}

		public virtual bool IsClosedAlong
		{
			get
			{ return SweepPath.IsClosedAlong; }
		}

		public virtual bool AddStartCap
		{
			get
			{ return IsSolid && Profile.IsClosedAround; }
		}

		public virtual bool AddEndCap
		{
			get
			{ return IsSolid && Profile.IsClosedAround; }
		}

		public virtual void NoteCap(int iStage, Face cap)
		{
			// Caps use negative tags (-1 at the start, -2 at the end) so they cannot collide with
			// swept tags, which are 1 or more.
			cap.SurfaceTag = iStage == 0 ? -1 : -2;
			cap.MaterialName = null;
		}

		public virtual int Along
		{
			get { return SweepPath.Count - 1; }
		}

		public virtual int Around
		{
			get { return Profile.Count - 1; }
		}

		public virtual bool IsClosedAround
		{
			get { return Profile.IsClosedAround; }
		}

		/// <summary>
		/// Projects the profile vertex into the plane of the given stage, keeping
		/// the projected vertex in ws for the next stage, and returns it scaled
		/// about the center of that stage.
		/// </summary>
		/// <param name="iStage">index of the stage</param>
		/// <param name="iVertex">index of the profile vertex</param>
		/// <param name="ws">working points, one per profile vertex</param>
		/// <returns>point of the surface</returns>
		public virtual Point Point(int iStage, int iVertex, Point[] ws)
		{
			// ws carries each vertex from one stage to the next, so stages must be asked in order
			// starting at 0 for each vertex.
			if (iStage == 0)
			{
				ws[iVertex] = Profile[iVertex].Point;
			}
			ws[iVertex] = SweepPath.ToPlane(ws[iVertex], iStage);
			// The point stored in ws is left unscaled, so scaling does not build up from stage to
			// stage.
			return SweepPath.ToScale(ws[iVertex], iStage);
		}

		public virtual bool SmoothAlong(int iStage, int iVertex)
		{
			return Profile[iVertex].IsSmooth;
		}

		public virtual bool SmoothAround(int iStage, int iVertex)
		{
			return SweepPath[iStage].IsSmooth;
		}

		public virtual int SurfaceTag(int iStage, int iVertex)
		{
			return Profile[iVertex].SweptTag + SweepPath[iStage].BaseTag;
		}

		public virtual string MaterialName(int iStage, int iVertex)
		{
			return null;
		}
		#endregion
	}
	#endregion
}
