// Stand-in for the maker's geometry library Ifxlib.Geometry.MGDS: moves paths and blocks between
// Ifxlib.Geometry and the CAD program's current primitive and object (through MGDSNet's Cad calls).
using Ifxlib.Geometry;
using Cad = Dravarel.MGDS.Cad;

namespace Ifxlib.Geometry.MGDS
{
    public static class GeomMGDS
    {
        /// <summary>The current primitive's points as a closed path (x and y only; arcs are taken as their chords).</summary>
        public static Path2D PrimitiveToPath()
        {
            int n = Cad.GetCurPriNP();
            var pts = new Cad.Vector[n];
            Cad.GetCurPriPts(n, pts);
            var path = new Path2D();
            foreach (var v in pts) path.Points.Add(new Vector2D(v.x, v.y));
            return path;
        }

        /// <summary>Draws each path of the block as a closed line into the current object.</summary>
        public static void BlockToPrimitives(Block2D block)
        {
            foreach (var path in block.Paths)
            {
                if (path.Points.Count < 2) continue;
                Cad.MoveTo(At(path.Points[0]));
                for (int i = 1; i < path.Points.Count; i++) Cad.LineTo(At(path.Points[i]));
                Cad.LineTo(At(path.Points[0]));
            }
        }

        private static Cad.Vector At(Vector2D p) => new Cad.Vector(p.X, p.Y, 0);
    }
}
