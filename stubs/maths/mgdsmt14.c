/* Stands in for mgdsmt14.dll, the CAD program's view projection, as called by 006's View.cs
 * (ToViewPlane, ToModel, SetExtentToFit, SetAngleToFit, SetDistanceToFit).
 * 2D views (TwoD 0, PrintLayout 99) map the model plane unchanged: the view's rectangle carries
 * the 2D rotation. 3D views look from View.Eye, look + distance * e, with
 * e = (-cos(wheel) sin(rho), cos(wheel) cos(rho), sin(wheel)) and rho = round + rotation2D; the view
 * plane has x to the right, y up (model z upright) and z the depth from the eye along the view
 * direction d = -e, so round = pi and wheel = pi/2 give the plan with x right and y up.
 * Perspectives (101-103) divide by that depth and scale so that a view 1000 wide spans the
 * view's angle; one- and two-point perspectives keep the picture plane upright.
 * Cabinet (6) and cavalier (7) keep the upright plane facing the eye true and draw depth at 45
 * degrees, halved for cabinet; planometric (5) keeps the plan true and draws heights upright.
 * The other types (orthographic, isometric, dimetric, trimetric) project orthographically. */
#include <math.h>

enum { TwoD = 0, Planometric = 5, Cabinet = 6, Cavalier = 7, PrintLayout = 99, Perspective1 = 101, Perspective3 = 103 };

typedef struct { double x, y, z; } vec;

static double dot(vec a, vec b) { return a.x * b.x + a.y * b.y + a.z * b.z; }
static vec comb(vec o, double a, vec p, double b, vec q, double c, vec r)
{
	vec v = { o.x + a * p.x + b * q.x + c * r.x, o.y + a * p.y + b * q.y + c * r.y, o.z + a * p.z + b * q.z + c * r.z };
	return v;
}

/* The frame of a 3D view: origin o, the model directions a1, a2, a3 of the view plane's x, y and
 * depth, and the view-plane image (sx, sy) of a unit step along a3 (oblique types only). */
typedef struct { vec o, a1, a2, a3; double sx, sy, scale; int perspective; } frame;

static frame view_frame(int type, double rot2d, vec look, double round, double wheel, double distance, double angle)
{
	frame f = { { 0, 0, 0 }, { 1, 0, 0 }, { 0, 1, 0 }, { 0, 0, 1 }, 0, 0, 0, 0 };
	double rho = round + rot2d, cr = cos(rho), sr = sin(rho), cw = cos(wheel), sw = sin(wheel);
	vec right = { -cr, -sr, 0 }, away = { sr, -cr, 0 }, up = { 0, 0, 1 }, e = { -cw * sr, cw * cr, sw };
	if (type == TwoD || type == PrintLayout)
		return f;
	f.o = look;
	f.a1 = right;
	if (type == Cabinet || type == Cavalier) {
		f.a2 = up;
		f.a3 = away;
		f.sx = f.sy = (type == Cabinet ? 0.5 : 1.0) * sqrt(0.5);
		return f;
	}
	if (type == Planometric) {
		f.a2 = away;
		f.a3 = up;
		f.sy = 1.0;
		return f;
	}
	f.o = comb(look, distance, e, 0, e, 0, e);
	if (type >= Perspective1 && type < Perspective3)
		sw = 0, cw = 1;
	/* up = right x d and d, with d = -e (e upright for the upright picture plane) */
	f.a2.x = sr * sw, f.a2.y = -cr * sw, f.a2.z = cw;
	f.a3.x = cw * sr, f.a3.y = -cw * cr, f.a3.z = -sw;
	if (type >= Perspective1) {
		f.perspective = 1;
		f.scale = 500.0 / tan(angle / 2.0);
	}
	return f;
}

void AdkModelToViewPlane(double *vx, double *vy, double *vz, double mx, double my, double mz,
	int viewType, double rotation2D, double lookX, double lookY, double lookZ, double round, double wheel, double distance, double angle)
{
	vec look = { lookX, lookY, lookZ };
	frame f = view_frame(viewType, rotation2D, look, round, wheel, distance, angle);
	vec q = { mx - f.o.x, my - f.o.y, mz - f.o.z };
	double c1 = dot(q, f.a1), c2 = dot(q, f.a2), c3 = dot(q, f.a3);
	if (f.perspective) {
		*vx = f.scale * c1 / c3;
		*vy = f.scale * c2 / c3;
	} else {
		*vx = c1 + f.sx * c3;
		*vy = c2 + f.sy * c3;
	}
	*vz = c3;
}

void AdkViewPlaneToModel(double *mx, double *my, double *mz, double vx, double vy, double vz,
	int viewType, double rotation2D, double lookX, double lookY, double lookZ, double round, double wheel, double distance, double angle)
{
	vec look = { lookX, lookY, lookZ }, m;
	frame f = view_frame(viewType, rotation2D, look, round, wheel, distance, angle);
	double c1, c2;
	if (f.perspective) {
		c1 = vx * vz / f.scale;
		c2 = vy * vz / f.scale;
	} else {
		c1 = vx - f.sx * vz;
		c2 = vy - f.sy * vz;
	}
	m = comb(f.o, c1, f.a1, c2, f.a2, vz, f.a3);
	*mx = m.x, *my = m.y, *mz = m.z;
}
