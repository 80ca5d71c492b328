using System.Collections.Generic;

namespace Dravarel.Adk {
    /// <summary>
    /// A corner of a <see cref="Polyface"/>; created through <see cref="Polyface.VertexCollection.Add"/>.
    /// </summary>
    public class Vertex {
        private Polyface m_polyface;
        private Point m_point;
        /// <summary>
        /// Edges leaving this vertex that are not yet spliced into a face cycle here.
        /// </summary>
        private List<Edge> m_edge0s = new List<Edge>();

        /// <summary>
        /// Creates the vertex and registers it in the polyface's vertex list.
        /// </summary>
        internal Vertex(Polyface polyface, Point point) {
            m_polyface = polyface;
            m_point = point;
            polyface.m_vertices.Add(this);
        }

        /// <summary>
        /// The polyface this vertex belongs to
        /// </summary>
        public Polyface Polyface { get { return m_polyface; } }

        /// <summary>
        /// The location of this vertex
        /// </summary>
        public Point Point { get { return m_point; } set { m_point = value; } }

        internal IEnumerable<Edge> Edge0s { get { return m_edge0s; } }
        internal void AddToEdge0s(Edge e) { m_edge0s.Add(e); }
        internal void RemoveFromEdge0s(Edge e) { m_edge0s.Remove(e); }
    }
}
