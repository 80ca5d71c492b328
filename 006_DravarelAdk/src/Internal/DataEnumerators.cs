/*
 * Defines abstract enumerator bases for the document's data types and a static session registry.
 * Each enumerator pairs a current-item property with a method that advances and returns the next
 * item; the last three also require disposal. Globals keeps one current session, used by
 * GlobalsImp, apart from a dictionary of sessions keyed by application handle.
 */
using System;

namespace Dravarel.Adk.Internal
{
	/// <summary>
	/// Every enumerator here follows this shape: a property for the current item and a method that
	/// moves on and returns the next one.
	/// </summary>
	internal abstract class CharstyleEnumerator
	{
		public abstract Charstyle Charstyle { get;}
		public abstract Charstyle Next();
	}

	internal abstract class WindowEnumerator
	{
		public abstract Window Window { get;}
		public abstract Window NextWindow();
	}

	internal abstract class LayerEnumerator
	{
		public abstract Layer Layer { get;}
		public abstract Layer NextLayer();
	}

	internal abstract class Globals
	{
		public static IGlobals GlobalsImp
		{
			get
			{
				// Throws until the Session setter has run; afterwards it forwards to whichever
				// session was assigned most recently.
				if(m_session == null)
					throw new System.InvalidOperationException("Global functions are not available because" +
                        " no session object has been created.");
				return m_session.GlobalsImp;
			}
		}

		/// <summary>
		/// Write-only and separate from the dictionary: AddSession does not set this, and
		/// RemoveSession does not clear it.
		/// </summary>
		internal static ISessionHelper Session { set { m_session = value; } }
        private static ISessionHelper m_session;
        
        internal static void AddSession(ISessionHelper session, IntPtr mgdsApplication)
        {
            if (sessions == null)
            {
                // Created on first use, with an initial capacity of 3.
                sessions = new System.Collections.Generic.Dictionary<IntPtr, ISessionHelper>(3);
            }
            // Dictionary.Add throws ArgumentException if the same handle is added twice.
            sessions.Add(mgdsApplication, session);
        }
        public static void RemoveSession(IntPtr mgdsApplication)
        {
            if (sessions != null)
            {
                // Does nothing for an unknown handle or before any AddSession call.
                sessions.Remove(mgdsApplication);
            }
        }

        public static ISessionHelper GetSession(IntPtr mgdsApplication)
        {
            ISessionHelper session;
            // Returns null rather than throwing when the handle is not registered.
            if (sessions != null && sessions.TryGetValue(mgdsApplication, out session))
            {
                return session;
            }
            return null;
        }

        static System.Collections.Generic.Dictionary<IntPtr, ISessionHelper> sessions;
	}
	
	internal abstract class OcdEnumerator
	{
		public abstract Ocd Ocd{ get;}
		public abstract Ocd NextOcd();
	}

	internal abstract class LightstyleEnumerator
	{
		public abstract Lightstyle Lightstyle { get; }
		public abstract Lightstyle Next();
	}

	internal abstract class LinestyleEnumerator
	{
		public abstract Linestyle Linestyle { get; }
		public abstract Linestyle Next();
	}

	internal abstract class MaterialEnumerator
	{
		public abstract Material Material { get; }
		public abstract Material Next();
	}

	internal abstract class MnemonicEnumerator
	{
		public abstract Mnemonic Mnemonic { get; }
		public abstract Mnemonic Next();
	}

	internal abstract class PrimitiveEnumHelper
	{
		public abstract Primitive Primitive { get; }
		public abstract Primitive NextPrimitive();
	}

	internal abstract class ObjEnumHelper
	{
		public abstract Obj Obj { get; }
		public abstract Obj NextObj();
	}


	internal abstract class PhaseEnumerator
	{
		public abstract Phase Phase { get; }
		public abstract Phase NextPhase();
	}

	internal abstract class SavedViewEnumerator
	{
		public abstract SavedView SavedView { get; }
		public abstract SavedView NextSavedView();
	}

	internal abstract class SchemaEnumerator
	{
		public abstract Schema Schema { get; }
		public abstract Schema Next();
	}

	/// <summary>
	/// These last three enumerators implement IDisposable, so callers should dispose them once
	/// enumeration is finished.
	/// </summary>
	internal abstract class ItemEnumerator : IDisposable
	{
		public abstract object Item { get; }
		public abstract object NextItem();
		public abstract void Dispose();
	}

	internal abstract class OVEnumerator : IDisposable
	{
		public abstract Obj Obj { get; }
		public abstract Obj NextObj();
		public abstract void Dispose();
	}
	
	internal abstract class OVPEnumerator : IDisposable
	{
		public abstract Primitive Primitive { get; }
		public abstract Primitive NextPrimitive();
		public abstract void Dispose();
	}
}
