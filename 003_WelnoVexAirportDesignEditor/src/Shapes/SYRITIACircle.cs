/*
 * Piccolo path node that draws a circle of the given diameter centred on its own origin, with a
 * fill and an optional outline pen.
 */
using UMD.HCIL.Piccolo.Nodes;
using System.Drawing;
using System;
namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
	public class SYRITIACircle : PPath
	{
		public SYRITIACircle(double diameter, Brush fill, Pen pen = null)
		{
			AddEllipse((float)(- diameter) / 2, (float) (- diameter) / 2, (float) diameter, (float)diameter);
			Brush = fill;
			Pen = pen;
		}
	}
}
