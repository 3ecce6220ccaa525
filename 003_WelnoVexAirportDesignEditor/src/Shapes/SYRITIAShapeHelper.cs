/*
 * Static drawing helpers for the airport editor's Piccolo canvas. They map runway surfaces to
 * configured colors and read back their alpha, build triangle polygons, and turn Bezier curves
 * into either sampled point arrays or PPath segments. A quadratic curve is first converted to
 * cubic control points by Quadratic2CubicBezier, and both the three-point BezierPoints overload
 * and BezierCurve build on that result. SurfaceColor reads the colors from G.ColorSettings; the
 * geometry methods depend only on their arguments.
 */
using System.Drawing.Drawing2D;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using System.Collections.Generic;
using WelnoVex.Flightsim.Enumerations;
using UMD.HCIL.Piccolo.Event;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    using UMD.HCIL.Piccolo;
	using UMD.HCIL.Piccolo.Nodes;

	using System.Drawing;
	
	public static class SYRITIAShapeHelper
	{
        /// <summary>
        /// Each listed surface is looked up under its own color type in G.ColorSettings, so
        /// changing the settings recolors that surface. Any value not covered by a case falls back
        /// to the fixed LightSlateGray, which is not read from the settings.
        /// </summary>
        public static Color SurfaceColor(RunwaySurface surface)
        {
            switch (surface)
            {
                case RunwaySurface.Concrete:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_CONCRETE);
                case RunwaySurface.Grass:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_GRASS);
                case RunwaySurface.Water:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_WATER);
                case RunwaySurface.Cement:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_CEMENT);
                case RunwaySurface.Asphalt:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_ASPHALT);
                case RunwaySurface.Clay:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_CLAY);
                case RunwaySurface.Snow:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_SNOW);
                case RunwaySurface.Ice:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_ICE);
				case RunwaySurface.Dirt:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_DIRT);
				case RunwaySurface.Coral:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_CORAL);
                case RunwaySurface.Gravel:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_GRAVEL);
                case RunwaySurface.OilTreated:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_OIL_TREATED);
                case RunwaySurface.SteelMats:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_STEEL_MATS);
                case RunwaySurface.Bituminus:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_BITUMINOUS);
                case RunwaySurface.Brick:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_BRICK);
                case RunwaySurface.Macadam:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_MACADAM);
                case RunwaySurface.Planks:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_PLANKS);
				case RunwaySurface.Sand:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_SAND);
                case RunwaySurface.Shale:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_SHALE);
                case RunwaySurface.Tarmac:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_TARMAC);
                case RunwaySurface.Unknown:
                    return G.ColorSettings.GetColor(SYRITIAColorType.SURFACE_UNKNOWN);
                default:
                    return Color.LightSlateGray;
            }
        }

        /// <summary>
        /// Returns the alpha channel (0 to 255) of the surface's configured color, so a surface's
        /// transparency follows whatever alpha the settings store for it.
        /// </summary>
        public static int GetTransparencyFromSurface(RunwaySurface surface)
        {
            var col = SurfaceColor(surface);
            return col.A;
        }

        /// <summary>
        /// The non-inverted triangle has its base on y = 0 and its apex at (0, -height), on the
        /// negative-y side of the origin. For example, width 10 and height 8 give (-5,0), (5,0) and
        /// (0,-8). The inverted triangle puts its apex at the origin and its base at y = height.
        /// The pen defaults to null and is assigned as given.
        /// </summary>
        public static PPath Triangle(float width, float height, bool inverted, Brush brush, Pen pen = null)
        {
            PointF[] p = new PointF[3];
            if (!inverted)
            {
                p[0].X = -width / 2;
                p[0].Y = 0;
                p[1].X = width / 2;
                p[1].Y = 0;
                p[2].X = 0;
                p[2].Y = -height;
            }
            else
            {
                p[0].X = 0;
                p[0].Y = 0;
                p[1].X = -width / 2;
                p[1].Y = height;
                p[2].X = width / 2;
                p[2].Y = height;
            }
            PPath shp = PPath.CreatePolygon(p);
            shp.Brush = brush;
            shp.Pen = pen;
            return shp;
        }

		/// <summary>
		/// Returns an array containing pointsPerCurve PointF objects containing x, y 
		/// coordinates for the cubic Bezier curve defined b y the 4 PointF values specified
		/// </summary>
		/// <param name="p0">The starting point in the curve</param>
		/// <param name="p1">The first control point in the curve</param>
		/// <param name="p2">The second control point I nthe curve</param>
		/// <param name="p3">The end point in the curve</param>
		/// <param name="pointsPerCurve">The number of points at which to calculate the x-y coordinats</param>
		/// <returns>
		///  An array containing pointsPerCurve PointF objects containing x, y 
		/// coordinates for the cubic Bezier curve
		/// </returns>
		public static PointF[] BezierPoints( PointF p0, PointF p1, PointF p2, PointF p3, int pointsPerCurve)
		{
			// If pointsPerCurve is 0, t_step is positive infinity, the loop never runs, and only
			// p0 and p3 are returned.
			float t_step = 1f/ (float)pointsPerCurve;
			List<PointF> pts = new List<PointF>();
			pts.Add(p0);
			int i = 1;
			// Only t values strictly below 1 are sampled, and p3 is appended after the loop. With
			// pointsPerCurve 4, t takes the values 0.25, 0.5 and 0.75, so the result has 5 points.
			for(float t=t_step;t<1;t+=t_step)
			{
				float T = 1-t;
				// These are the cubic Bernstein weights and they sum to 1. At t = 0.5 they are
				// 0.125, 0.375, 0.375 and 0.125, which puts the point at the weighted average of
				// the four control points.
				float a = T*T*T;
				float b = 3*t*T*T;
				float c = 3*t*t*T;
				float d = t*t*t;
				float x = a* p0.X + b*p1.X + c*p2.X + d*p3.X;
				float y = a* p0.Y + b*p1.Y + c*p2.Y + d*p3.Y;
				pts.Add(new PointF(x, y));
				i++;
			}
			pts.Add(p3);
			return pts.ToArray();
		}

		/// <summary>
		/// Samples a quadratic curve by converting it to its equivalent cubic, then using the same
		/// stepping as the four-point overload.
		/// </summary>
		public static PointF[] BezierPoints(PointF p0, PointF p1, PointF p2, int pointsPerCurve)
		{
			PointF[] pts = Quadratic2CubicBezier(p0, p1, p2);
			float t_step = 1f / (float)pointsPerCurve;
			List<PointF> points = new List<PointF>();
			points.Add(pts[0]);
			int i = 1;
			for (float t = t_step; t < 1; t += t_step)
			{
				float T = 1 - t;
				float a = T * T * T;
				float b = 3 * t * T * T;
				float c = 3 * t * t * T;
				float d = t * t * t;
				float x = a * pts[0].X + b * pts[1].X + c * pts[2].X + d * pts[3].X;
				float y = a * pts[0].Y + b * pts[1].Y + c * pts[2].Y + d * pts[3].Y;
				points.Add(new PointF(x, y));
				i++;
			}
			points.Add(pts[3]);
			return points.ToArray();
		}

		/// <summary>
		/// Degree elevation: each cubic control point lies two thirds of the way from an endpoint
		/// toward the quadratic control point p1, so the cubic traces exactly the same curve. For
		/// example, p0 = (0,0), p1 = (3,3) and p2 = (6,0) give cubic controls (2,2) and (4,2).
		/// </summary>
		public static PointF[] Quadratic2CubicBezier(PointF p0, PointF p1, PointF p2)
		{
			PointF[] pts = new PointF[4];
			pts[0] = p0;
			pts[1] = new PointF();
			pts[1].X = p0.X + 2 * (p1.X - p0.X) / 3;
			pts[1].Y = p0.Y + 2 * (p1.Y - p0.Y) / 3;			
			pts[2] = new PointF();
			// p1 + (p2 - p1) / 3 is the same point as p2 + 2(p1 - p2) / 3, which mirrors the
			// formula for the first control point.
			pts[2].X = p1.X + (1 * (p2.X - p1.X) / 3);
			pts[2].Y = p1.Y + (1 * (p2.Y - p1.Y) / 3);			
			pts[3] = p2;
			return pts;
		}

		
		/// <summary>
		/// Builds the quadratic curve as a single cubic Bezier segment in a new PPath rather than
		/// as sampled points; no brush or pen is set here.
		/// </summary>
		public static PPath BezierCurve(PointF p0, PointF p1, PointF p2)
		{
			PointF[] pts = Quadratic2CubicBezier(p0, p1, p2);
			PPath p = new PPath();
			p.AddBezier(pts[0].X, pts[0].Y, pts[1].X, pts[1].Y, pts[2].X, pts[2].Y, pts[3].X, pts[3].Y);
			return p;
		}

		/// <summary>
		/// Sample count for the BezierPoints overloads; the getter returns the constant 9.
		/// </summary>
		public static int PointsPerCurve { get { return 9; } }
	}
}
