using Dravarel.Adk.Internal;
using System;
using System.Collections.Generic;
using System.IO;

namespace Dravarel.Adk
{
	/// <summary>
	/// A drawing window of a document, holding phases, layers, objects and primitives.
	/// </summary>
	public abstract class Window : IAttributed, ILayerSet, IObjSet, IPrimitiveSet
	{
		public abstract AttributeDatumCollection AttributeData { get; }
		public abstract AttributeDatum FindAttribute(string path, string mnemonic);
		public abstract AttributeDatum FindAttribute(View view, string path, string mnemonic);

		public abstract Axes Axes { get; set; }

		public abstract SavedView DefaultSavedView { get; }

		/// <summary>
		/// Parent document.
		/// </summary>
		public abstract Document Document { get; }

		public abstract bool IsDeleted { get; }

		/// <summary>
		/// Enclosing box
		/// </summary>
		public abstract Extent Extent { get; }

		/// <summary>
		/// See FileState enumeration for details.
		/// </summary>
		public abstract FileState FileState { get; }

		/// <summary>
		/// True if it or any of its objects has been
		/// modified but not yet stored.
		/// </summary>
		public abstract bool IsModified { get; }

		public abstract string Label { get; set; }

		public abstract string Name { get; set; }

		public abstract Paper Paper { get; set; }

		public abstract void Delete();

		public abstract void Disown();

		public abstract void Own();

		public abstract void Save();

		public abstract void SaveAs(string pathname);

		public abstract void SetDefaultSavedView(SavedView existing);

		/// <summary>
		/// Maps the requested accessibility onto a minimum phase status, which relies on
		/// PhaseStatus being ordered Visible &lt; Hittable &lt; Editable. Any other value throws.
		/// </summary>
		bool CheckStatus(RequiredAccessibility accessibility, Phase phase)
		{
			switch (accessibility) {
				case RequiredAccessibility.Visible:
					return phase.Status >= PhaseStatus.Visible;
				case RequiredAccessibility.Hittable:
					return phase.Status >= PhaseStatus.Hittable;
				case RequiredAccessibility.Editable:
					return phase.Status >= PhaseStatus.Editable;
				default:
					throw new ArgumentOutOfRangeException("accessibility");
			}
		}

		/// <summary>
		/// Obtains all Primitives in each Phase that have
		/// Status &gt;= Visible.
		/// </summary>
		public virtual IEnumerable<P> GetPrimitives<P>() where P : Primitive
		{
			return GetPrimitives<P>(RequiredAccessibility.Visible, "**", "**");
		}

		/// <summary>
		/// Obtains Primitives in each Phase 
		/// that have matching Layer and Obj names and that satisfy 
		/// accessibility requirements.
		/// </summary>
		public virtual IEnumerable<P> GetPrimitives<P>(RequiredAccessibility accessibility, string layerWildname, string objWildname) where P : Primitive
		{
			// Phases builds a new PhaseCollection on every access, so this loop walks the current
			// phases of the window each time the sequence is enumerated.
			foreach (Phase phase in Phases)
			{
				if (CheckStatus(accessibility, phase))
				{
					// Phases without a layer are skipped, and so are layers whose name does not
					// match the wildcard.
					Layer la = phase.Layer();
					if (la != null && ((ILayerHelper)la).NameMatches(layerWildname))
					{
						IPhaseHelper pf = (IPhaseHelper)phase;
						// The using block disposes the enumerator even when the caller stops
						// iterating early, because the iterator's finally runs on Dispose.
						using (OVPEnumerator primEnum = pf.OVPEnumerator(accessibility, objWildname))
						{
							Primitive prim = primEnum.Primitive;
							while (prim != null)
							{
								// Moves to the next primitive before yielding, so the enumerator
								// has already advanced past the item the caller is holding when
								// the caller resumes.
								Primitive current = prim;
								prim = primEnum.NextPrimitive();
								if (current is P)
								{
									yield return (P)current;
								}
							}
						}
					}
				}
			}
		}


		/// <summary>
		/// Equivalent to GetObjs with accessibility set to Visible and
		/// both wildnames set to "**".
		/// </summary>
		public IEnumerable<O> GetObjs<O>() where O : Obj
		{
			return GetObjs<O>(RequiredAccessibility.Visible, "**", "**");
		}
		
		/// <summary>
		/// Obtains Objs that have matching Layer and Obj names and
		/// that satisfy accessibility requirements. Instances are
		/// enumerated when O is Instance.
		/// </summary>
		public IEnumerable<O> GetObjs<O>(RequiredAccessibility accessibility, string layerWildname, string objWildname) where O : Obj
		{
			// Instances are enumerated only when O is exactly Instance. For every other type the
			// enumerator returns plain objects, and those are then filtered by the type test.
			ObjInstanceMode instanceMode = typeof(O) == typeof(Instance) ? ObjInstanceMode.Instances : ObjInstanceMode.Objects;
			foreach (Phase phase in Phases)
			{
				if (CheckStatus(accessibility, phase))
				{
					Layer la = phase.Layer();
					if (la != null && ((ILayerHelper)la).NameMatches(layerWildname))
					{
						IPhaseHelper pf = (IPhaseHelper)phase;
						using (OVEnumerator objEnum = pf.OVEnumerator(accessibility, objWildname, instanceMode))
						{
							Obj obj = objEnum.Obj;
							while (obj != null)
							{
								// Advances before yielding, in the same way as GetPrimitives.
								Obj current = obj;
								obj = objEnum.NextObj();
								if (current is O)
								{
									yield return (O)current;
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Includes layers in all phases that have Status &gt;= Visible.
		/// </summary>
		public virtual IEnumerable<Layer> GetLayers()
		{
			return GetLayers(RequiredAccessibility.Visible, "**");
		}

		/// <summary>
		/// Obtains all layers that match a layer wildcard name and whose
		/// phases satisfy the accessibility requirement.
		/// </summary>
		public virtual IEnumerable<Layer> GetLayers(RequiredAccessibility accessibility, string layerWildname)
		{
			foreach (Phase ph in Phases)
			{
				if (CheckStatus(accessibility, ph))
				{

					Layer la = ph.Layer();
					if (la != null && ((ILayerHelper)la).NameMatches(layerWildname))
					{
						yield return la;
					}
				}
			}
		}

		public MnemonicApplicability MnemonicApplicability
		{
			get
			{ return MnemonicApplicability.Window; }
		}

		/// <summary>
		/// Short-cut for new PhaseCollection(this).
		/// </summary>
		public PhaseCollection Phases
		{
			get
			{
				return new PhaseCollection(this);
			}
		}

		/// <summary>
		/// Short-cut for new SavedViewCollection(this).
		/// </summary>
		public SavedViewCollection SavedViews
		{
			get
			{
				return new SavedViewCollection(this);
			}
		}

		/// <summary>
		/// Creates a copy of this window with the given name in the
		/// specified document.
		/// </summary>
		public Window CopyTo(Document parent, string name)
		{
			if (parent == null)
			{
				throw new ArgumentNullException("parent");
			}

			if (name == null)
			{
				throw new ArgumentNullException("name");
			}

			// The window is created by the target document's helper from this window, so the copy
			// is owned by parent and not by this window's document.
			return parent.Helper.CreateWindow(name, this);
		}


		/// <summary>
		/// Creates a new, empty window with the given name in the
		/// specified document.
		/// </summary>
		public static Window Create(Document parent, string name)
		{
			if (parent == null)
			{
				throw new ArgumentNullException("parent");
			}

			if (name == null)
			{
				throw new ArgumentNullException("name");
			}

			return parent.Helper.CreateWindow(name);
		}

		/// <summary>
		/// Creates a new window with the given name in the specified
		/// document from the contents of a stream.
		/// </summary>
		public static Window Create(Document parent, string name, Stream stream)
		{
			if (parent == null)
			{
				throw new ArgumentNullException("parent");
			}

			if (name == null)
			{
				throw new ArgumentNullException("name");
			}

			if (stream == null)
			{
				throw new ArgumentNullException("stream");
			}

			return parent.Helper.CreateWindow(name, stream);
		}

		public void MoveTo(Document parent)
		{
			if (parent == null)
			{
				throw new ArgumentNullException("parent");
			}

			// Moving hands the window to the new parent's helper. The name is not checked here.
			parent.Helper.Adopt(this);
		}

		/// <summary>
		/// Opens the named window in the specified document.
		/// </summary>
		public static Window Open(Document parent, string name, RequiredFileState requiredState)
		{
			if (parent == null)
			{
				throw new ArgumentNullException("parent");
			}
			// name is passed on without a null check, unlike in Create.
			return parent.Helper.OpenWindow(name, requiredState);
		}
	}

	public class WindowCollection : System.Collections.Generic.IEnumerable<Window>
	{
		Document m_parent;

		internal WindowCollection(Document parent)
		{
			m_parent = parent;
		}

		#region IEnumerable<Window> Members

		public System.Collections.Generic.IEnumerator<Window> GetEnumerator()
		{
			// The enumerator is not disposed here; the loop ends when NextWindow returns null.
			WindowEnumerator winEnum = m_parent.Helper.WindowEnumerator();
			Window win = winEnum.Window;
			while (win != null)
			{
				// The current window is captured before advancing, so the yielded window is not
				// the one the enumerator now points at.
				Window current = win;
				win = winEnum.NextWindow();
				yield return current;
			}
		}

		#endregion

		#region IEnumerable Members

		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{ return GetEnumerator(); }

		#endregion

		/// <summary>
		/// Returns null if it does not exist.
		/// </summary>
		/// <param name="name"></param>
		public Window this[string name]
		{
			// Linear search by exact, case-sensitive name; the first match wins when names repeat.
			get
			{
				foreach (Window win in this)
				{
					if (win.Name == name)
					{
						return win;
					}
				}
				return null;
			}
		}
	}
}
