/* Stands in for isicor14.dll, the CAD program's native arc maths, as called by 006's Arc.cs.
 * Arcs are bulge arcs on a unit chord: the bulge b is the sagitta over half the chord, so the arc
 * sweeps 4*atan(b) and has radius (1/b + b)/4. A positive bulge bulges to the right of the chord
 * (the side Arc.RightVector points to); results there are positive, and odd in b.
 * In the split frame the chord runs along y from (0,-0.5) to (0,0.5) and x points to the right. */
#include <math.h>

/* theta - sin(theta), by its series where the difference loses precision */
static double theta_less_sin(double t)
{
	double t2 = t * t;
	if (fabs(t) < 1e-3)
		return t * t2 / 6.0 * (1.0 - t2 / 20.0 * (1.0 - t2 / 42.0));
	return t - sin(t);
}

/* length of the arc */
double VELVOVOArcLength(double b)
{
	if (fabs(b) < 1e-12)
		return 1.0;
	return (1.0 + b * b) * atan(b) / b;
}

/* area between the arc and its chord */
double VELVOVOArcSegmentArea(double b)
{
	double r = (1.0 / b + b) / 4.0;
	if (b == 0.0)
		return 0.0;
	return r * r * theta_less_sin(4.0 * atan(b)) / 2.0;
}

/* distance of the segment's centre of gravity from the chord's midpoint */
double VELVOVOArcSegmentCoG(double b)
{
	double t = 4.0 * atan(b), r, s;
	if (fabs(b) < 1e-6)
		return b / 5.0; /* a flat segment is a parabola's: 2/5 of the sagitta b/2 */
	r = (1.0 / b + b) / 4.0;
	s = sin(t / 2.0);
	return 4.0 * r * s * s * s / (3.0 * theta_less_sin(t)) - (1.0 / b - b) / 4.0;
}

/* Splits the arc at f (-1 start .. 1 end, in proportion to the length): the bulges b1 and b2 of
 * the two parts, the split point (px, py) and the unit tangent (tx, ty) there. */
double VELVOVOArcSplit(double f, double b, double *b1, double *px, double *py, double *tx, double *ty, double *b2)
{
	double t = 4.0 * atan(b), psi = f * t / 2.0, prop = (f + 1.0) / 2.0;
	*b1 = tan(prop * t / 4.0);
	*b2 = tan((1.0 - prop) * t / 4.0);
	*tx = -sin(psi);
	*ty = cos(psi);
	if (fabs(b) < 1e-12) {
		*px = 0.0;
		*py = f / 2.0;
	} else {
		double r = (1.0 / b + b) / 4.0;
		*px = r * cos(psi) - (1.0 / b - b) / 4.0;
		*py = r * sin(psi);
	}
	return 0.0;
}
