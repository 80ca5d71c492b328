using System;
using System.Diagnostics.CodeAnalysis;
using System.Collections.Generic;

namespace Dravarel.Adk
{
	/// <summary>
	/// Primitives of this type mark the boundary of a solid 3D object.
	/// </summary>
	public abstract class ClumpPrimitive : Primitive
	{
	    /// <summary>
	    /// A function for handling polyface fragments returned when a set of polyfaces are returned from GetPolyface.
	    /// </summary>
	    /// <param name="sender">The ClumpPrimitive, or null if the fragment is the union of more than one ClumpPrimitive.</param>
	    /// <param name="pfs">The polyface fragment list.</param>
	    /// <returns></returns>
  		public delegate bool PolyfaceFragmentHandler(ClumpPrimitive sender, List<Polyface> pfs);

		/// <summary>The name of the associated linestyle or null.</summary>
		public abstract string LinestyleName {get; set;}
	
		/// <summary>The name of the associated material or null.</summary>
		public abstract string MaterialName {get; set;}
	
		/// <summary>Determines whether this clump is solid or void.</summary>
		/// <returns><see langword="true" /> if this clump is a "solid"
		/// clump, or <see langword="false" /> if it is a "void" clump.</returns>
		public abstract bool IsSolid { get; }
	
		/// <summary>Sets the polyface definition from which the object and the primitive are constructed.</summary>
		/// <param name="pf">The polyface to use.</param>
		/// <param name="createExtraPrimitives">
		/// Indicated whether or not to create extra clump primitives from fragments of the union
		/// of this polyface with itself the way <see cref="GetPolyface()" /> does.</param>
		public abstract void SetPolyface(Polyface pf, bool createExtraPrimitives);
	
		/// <summary>Sets the polyface definition from which the object and the primitive
		/// are constructed, and processes each set of disjoint fragments using a callback.</summary>
		/// <param name="pf">The polyface to use.</param>
		/// <param name="processIt"><see cref="PolyfaceFragmentHandler" /> callback.</param>
		public abstract void SetPolyface(Polyface pf, PolyfaceFragmentHandler processIt);
	
		/// <summary>Reverses the sense of faces of any solid contributing to this clump.</summary>
		public abstract void Reverse();
	
		/// <summary>Computes the area of the polyface lateral surface.</summary>
		/// <returns>The area of the polyface.</returns>
		public abstract double Area();
	
		/// <summary>Computes the volume.</summary>
		/// <returns>The volume.</returns>
		/// <remarks>
		/// <para>
		/// This function returns a negative value if the surface has been reversed.
		/// </para>
		/// </remarks>
		public abstract double Volume();

		/// <summary>Adds the polyface of this clump to that of the specified
		/// clump using the union operator.</summary>
		/// <param name="tool">The tool clump.</param>
		public abstract void Add(ClumpPrimitive tool);
	
		/// <summary>Subtracts the polyface of the specified clump from the one of
		/// this clump using the difference operator.</summary>
		/// <param name="tool">The tool clump.</param>
		/// <remarks>
		/// <para>
		/// The two polyfaces subtracted must not be reversed, not must they have holes.
		/// </para>
		/// </remarks>
		public abstract void Subtract(ClumpPrimitive tool);
	
		/// <summary>Computes the intersection of this clump's polyface and that of
		/// the specified clump.</summary>
		/// <param name="tool">The tool clump.</param>
		public abstract void Intersect(ClumpPrimitive tool);

		/// <summary>Bifurcates this polyface.</summary>
		/// <param name="p">A Plane segregating the two created polyfaces.</param>
		/// <param name="sectionMat">A material string for the third polyface.</param>
		public abstract void Slice(Plane p, string sectionMat);
	
		/// <summary>Bifurcates this clump's polyface and retains the foward.</summary>
		/// <param name="p">A Plane segregating the two created polyfaces.</param>
		/// <param name="sectionMat">A material string for the third polyface.</param>
		/// <remarks>
		/// <para>
		/// This method cuts off the portion of the polyface below the plane,
		/// and keeps the top.
		/// </para>
		/// </remarks>
		public abstract void SliceAbove(Plane p, string sectionMat);
	
		/// <summary>Bifurcates this clump's polyface and retains the bottom.</summary>
		/// <param name="p">A Plane segregating the two created polyfaces.</param>
		/// <param name="sectionMat">A material string for the third polyface.</param>
		/// <remarks>
		/// <para>
		/// This method cuts off the portion of the polyface above the plane and
		/// keeps the bottom.
		/// </para>
		/// </remarks>
		public abstract void SliceBelow(Plane p, string sectionMat);
	
		/// <summary>Constructs a section of this clump's polyface.</summary>
		/// <param name="p">The <see cref="Plane" /> defining the section.</param>
		/// <returns>A <see cref="Section" />.</returns>
		public abstract Section Section(Plane p);

		/// <summary>
		/// Factory method that creates a clump primitive.
		/// </summary>
		/// <remarks>
		/// <para>
		/// The clump is created using the <paramref name="pf" /> polyface supplied.
		/// </para>
		/// </remarks>
		/// <param name="parent">The object to contain the primitive.</param>
		/// <param name="placeBefore">The primitive to insert the created primitive or primitives before.</param>
		/// <param name="pf">The polyface to create the primitives with.</param>
		/// <param name="materialName">The material name, or null.</param>
		/// <param name="linestyleName">The linestyle name, or null.</param>
		/// <param name="createExtraPrimitives">
		/// Indicated whether or not to create extra clump primitives from fragments of the union
		/// of this polyface with itself the way <see cref="GetPolyface()" /> does.</param>
		/// <returns>The created primitive.</returns> 
		public static ClumpPrimitive Create(PlainObj parent, Primitive placeBefore, Polyface pf, string materialName, string linestyleName, bool createExtraPrimitives)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");

		    // The parent must implement the internal helper interface. With createExtraPrimitives,
		    // one polyface may produce several primitives, and only one is returned.
		    return ((Internal.IPlainObjHelper)parent).CreateClumpPrimitive(placeBefore, pf, materialName, linestyleName, createExtraPrimitives);
		}

		/// <summary>
		/// Factory method for creating a clump primitive from an Xml string representation.
		/// </summary>
		/// <param name="parent">The object to create the primitive in.</param>
		/// <param name="placeBefore">The primitive to insert the new clump before, or <see langword="null" /> to insert it at the end of the object's primitive list.</param>
		/// <param name="xml">The Xml string representation.</param>
		/// <returns>The created ClumpPrimitive.</returns>
		public static ClumpPrimitive CreateXml(PlainObj parent, Primitive placeBefore, string xml)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");

			// Parsing the XML is left to the parent's helper. Only the parent is checked here.
			return ((Internal.IPlainObjHelper)parent).CreateXmlClumpPrimitive(placeBefore, xml);
		}

		/// <summary>
		/// Copies this primitive into a new object with a new handle.
		/// </summary>
		/// <param name="parent">The object you want the new primitive to be a child of.</param>
		/// <param name="placeBefore">
		/// The primitive to insert the new primitive before, or <see langword="null" /> to insert it at the end of the object's primitive list.
		/// </param>
		/// <returns>The new copied primitive.</returns>
		public ClumpPrimitive CopyTo(PlainObj parent, Primitive placeBefore)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");

			return ((Internal.IPlainObjHelper)parent).CreatePrimitive(this, placeBefore);
		}
	
		/// <summary>Get the polyface union of this clump.</summary>
		/// <returns>The <see cref="Polyface" />.</returns>
		/// <seealso cref="GetPolyface(IEnumerable{ClumpPrimitive})" />
		public Polyface GetPolyface()
		{
			// A single clump is handled as a one-element union, so the result matches what the set
			// overload returns.
			return ClumpPrimitive.GetPolyface(this);
		}

        /// <summary>Get the polyface union of a set of clumps.</summary>
        /// <param name="clumps">The set of clumps to include in the polyface declaration.</param>
        /// <remarks>
        /// <para>
        /// To get the polyface declaration of a single clump, use <see cref="GetPolyface()" />.
        /// </para>
        /// </remarks>
        /// <returns>The <see cref="Polyface" />.</returns>
        /// <seealso cref="GetPolyface()" />
        public static Polyface GetPolyface(IEnumerable<ClumpPrimitive> clumps)
        {
            return Internal.Globals.GlobalsImp.GetPolyface(clumps);
        }

        /// <summary>Get the polyface union of a set of clumps.</summary>
        /// <param name="clumps">The set of clumps to include in the polyface declaration.</param>
        /// <returns>The <see cref="Polyface" />.</returns>
        [SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId="0",
        	Justification="GetPolyface checks the array for null.")]
        public static Polyface GetPolyface(params ClumpPrimitive[] clumps)
        {
            // The array overload passes through unchanged, so a null array reaches GetPolyface as
            // null.
            return GetPolyface((IEnumerable<ClumpPrimitive>)clumps);
        }
        
		/// <summary>Sets the polyface definition from which the object and the primitive are constructed, and creates extra primitives.</summary>
		/// <param name="pf">The polyface to use.</param>
        public void SetPolyface(Polyface pf)
        {
            // The default creates extra primitives from disjoint fragments of the union.
            SetPolyface(pf, true);
        }

        /// <summary>
        /// Finds intersecting pairs of clumps using a fast heuristic, and returns a <see cref="T:System.Collections.Generic.IEnumerable{ClumpClash}" /> of the clash references.
        /// </summary>
        /// <param name="clumps">The List to clash check.</param>
        /// <returns>A sequence of <see cref="ClumpClash" />.</returns>
        public static IEnumerable<ClumpClash> ClashCheck(IEnumerable<ClumpPrimitive> clumps)
        {
            // Clash detection is heuristic. Listed pairs are candidate clashes, not proven
            // intersections.
            return Internal.Globals.GlobalsImp.ClashCheck(clumps);
        }

        /// <summary>Finds intersecting pairs of clumps using a fast heuristic, and returns a <see cref="T:System.Collections.Generic.IEnumerable{ClumpClash}" /> of the clash references.</summary>
        /// <param name="clumps">The array of clumps to clash check.</param>
        /// <returns>A sequence of <see cref="ClumpClash" />.</returns>
        public static IEnumerable<ClumpClash> ClashCheck(params ClumpPrimitive[] clumps)
        {
            return ClashCheck((IEnumerable<ClumpPrimitive>)clumps);
        }
    }
}
