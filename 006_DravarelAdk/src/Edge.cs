namespace Dravarel.Adk {
    /// <summary>
    /// One direction of an edge of a <see cref="Polyface"/> (a half-edge). Each edge is stored once,
    /// as a forward edge, and its <see cref="Reversed"/> twin runs the other way. A face lies to the
    /// left of the edges of its boundary; <see cref="TurnLeft"/> is the next edge of that boundary
    /// and <see cref="BackLeft"/> the one before it.
    /// </summary>
    public abstract class Edge {
        private Face m_left;
        private Edge m_turnLeft, m_backLeft;

        /// <summary>The polyface this edge belongs to</summary>
        public abstract Polyface Polyface { get; }
        /// <summary>The vertex this edge starts at</summary>
        public abstract Vertex Start { get; }
        /// <summary>The vertex this edge ends at</summary>
        public abstract Vertex End { get; }
        /// <summary>The same edge in the opposite direction</summary>
        public abstract Edge Reversed { get; }
        /// <summary>Whether the surface is smooth across this edge (shared by both directions)</summary>
        public abstract bool IsSmooth { get; set; }

        /// <summary>The face to the left of this edge, or null</summary>
        public Face Left { get { return m_left; } internal set { m_left = value; } }
        /// <summary>The face to the right of this edge, or null</summary>
        public Face Right { get { return Reversed.Left; } internal set { Reversed.Left = value; } }
        /// <summary>The next edge around the face to the left, starting at <see cref="End"/></summary>
        public Edge TurnLeft { get { return m_turnLeft; } internal set { m_turnLeft = value; } }
        /// <summary>The previous edge around the face to the left, ending at <see cref="Start"/></summary>
        public Edge BackLeft { get { return m_backLeft; } internal set { m_backLeft = value; } }
        /// <summary>The edge leaving <see cref="End"/> along the face to the right</summary>
        public Edge TurnRight { get { return Reversed.BackLeft.Reversed; } internal set { Reversed.BackLeft = value.Reversed; } }
        /// <summary>The edge arriving at <see cref="Start"/> along the face to the right</summary>
        public Edge BackRight { get { return Reversed.TurnLeft.Reversed; } internal set { Reversed.TurnLeft = value.Reversed; } }

        /// <summary>
        /// Reverses the turns of this direction when the edge is reversed.
        /// </summary>
        internal void SwapTurns() { Edge e = m_turnLeft; m_turnLeft = m_backLeft; m_backLeft = e; }
    }

    /// <summary>
    /// The stored direction of an edge; creating one registers it in the polyface's edge list.
    /// A new edge is linked to its twin only: turning at either end goes back along the twin.
    /// </summary>
    internal sealed class ForwardEdge : Edge {
        private Polyface m_polyface;
        private Vertex m_start, m_end;
        private bool m_smooth;
        private ReversedEdge m_reversed;

        internal ForwardEdge(Polyface polyface, Vertex start, Vertex end, Face left, Face right, bool isSmooth) {
            m_polyface = polyface;
            m_start = start;
            m_end = end;
            m_smooth = isSmooth;
            m_reversed = new ReversedEdge(this);
            TurnLeft = BackLeft = m_reversed;
            m_reversed.TurnLeft = m_reversed.BackLeft = this;
            Left = left;
            m_reversed.Left = right;
            polyface.m_edges.Add(this);
        }

        public override Polyface Polyface { get { return m_polyface; } }
        public override Vertex Start { get { return m_start; } }
        public override Vertex End { get { return m_end; } }
        public override Edge Reversed { get { return m_reversed; } }
        public override bool IsSmooth { get { return m_smooth; } set { m_smooth = value; } }

        /// <summary>
        /// Turns the edge round: both directions keep their faces, and their turns run backwards.
        /// </summary>
        internal void Reverse() {
            Vertex v = m_start; m_start = m_end; m_end = v;
            SwapTurns();
            m_reversed.SwapTurns();
        }
    }

    /// <summary>
    /// The twin of a <see cref="ForwardEdge"/>, running from its end to its start.
    /// </summary>
    internal sealed class ReversedEdge : Edge {
        private ForwardEdge m_forward;

        internal ReversedEdge(ForwardEdge forward) { m_forward = forward; }

        public override Polyface Polyface { get { return m_forward.Polyface; } }
        public override Vertex Start { get { return m_forward.End; } }
        public override Vertex End { get { return m_forward.Start; } }
        public override Edge Reversed { get { return m_forward; } }
        public override bool IsSmooth { get { return m_forward.IsSmooth; } set { m_forward.IsSmooth = value; } }
    }
}
