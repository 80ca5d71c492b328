using System.Collections;
using System.Collections.Generic;

namespace Dravarel.Adk {
    /// <summary>
    /// A closed cycle of <see cref="Edge">edges</see> of a <see cref="Polyface"/>, each followed by its <see cref="Edge.TurnLeft"/>.
    /// </summary>
    public abstract class Loop {
        private Edge m_first;

        internal Loop(Edge first) { m_first = first; }

        /// <summary>
        /// The polyface this loop belongs to
        /// </summary>
        public Polyface Polyface { get { return m_first.Polyface; } }

        /// <summary>
        /// The edges of the loop in order, each starting where the one before ends
        /// </summary>
        public IEnumerable<Edge> Edges { get {
            Edge e = m_first;
            do { yield return e; e = e.TurnLeft; } while (e != m_first);
        } }

        internal Edge First { get { return m_first; } }
    }

    /// <summary>
    /// A face of a <see cref="Polyface"/>: its outer boundary runs anti-clockwise, with the face to its left.
    /// Creating one registers it in the polyface's face list.
    /// </summary>
    public class Face : Loop {
        internal List<Hole> m_holes = new List<Hole>();

        internal Face(Edge first) : base(first) { first.Polyface.m_faces.Add(this); }

        /// <summary>
        /// Name of the material of this face, or null
        /// </summary>
        public string MaterialName { get; set; }

        /// <summary>
        /// Tag that identifies the swept surface this face comes from
        /// </summary>
        public int SurfaceTag { get; set; }

        /// <summary>
        /// The holes in this face
        /// </summary>
        public HoleCollection Holes { get { return new HoleCollection(this); } }

        /// <summary>
        /// Turn this face into a hole of another face. Its own holes become faces of their own.
        /// </summary>
        /// <param name="parent">The face that gets the new hole</param>
        /// <param name="holes">The faces made from this face's holes</param>
        public void ConvertToHole(Face parent, out IEnumerable<Face> holes) {
            Polyface.m_faces.Remove(this);
            foreach (Edge e in Edges) e.Left = parent;
            parent.m_holes.Add(new Hole(First));
            List<Face> faces = new List<Face>();
            foreach (Hole h in m_holes) {
                Face f = new Face(h.First);
                foreach (Edge e in f.Edges) e.Left = f;
                faces.Add(f);
            }
            m_holes.Clear();
            holes = faces;
        }

        /// <summary>
        /// Collection of the <see cref="Hole">holes</see> of a <see cref="Face">face</see>
        /// </summary>
        public class HoleCollection : IEnumerable<Hole> {
            private Face m_face;
            internal HoleCollection(Face face) { m_face = face; }

            /// <summary>
            /// Add a hole with a particular boundary, which runs clockwise inside the face
            /// </summary>
            /// <exception cref="System.ArgumentException">If the edges do not form a valid cyclical boundary</exception>
            public Hole Add(IEnumerable<Edge> boundary) {
                IEnumerable<Face> _;
                m_face.Polyface.Faces.Add(boundary).ConvertToHole(m_face, out _);
                return m_face.m_holes[m_face.m_holes.Count - 1];
            }

            /// <summary>
            /// Add a hole with a particular boundary, which runs clockwise inside the face
            /// </summary>
            public Hole Add(params Edge[] boundary) { return Add(boundary as IEnumerable<Edge>); }

            /// <summary>
            /// Return an <see cref="IEnumerator{T}">enumerator</see> over the holes
            /// </summary>
            public IEnumerator<Hole> GetEnumerator() { return m_face.m_holes.GetEnumerator(); }
            IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
        }
    }

    /// <summary>
    /// A hole in a <see cref="Face"/>: its boundary runs clockwise, with the face to its left.
    /// </summary>
    public class Hole : Loop {
        internal Hole(Edge first) : base(first) { }
    }
}
