/*
 * Builds a filled, outlined rectangle path centred on the origin, so a width of 10 spans x from -5
 * to 5.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Util;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
	[Serializable]
	public class SYRITIARectangle : PPath
	{
		public SYRITIARectangle(double width, double length, Brush fill, Pen pen)
		{
			AddRectangle(-(float)width / 2, -(float)length / 2, (float)width, (float)length);
			this.Brush = fill;
			this.Pen = pen;
		}
	}
}
