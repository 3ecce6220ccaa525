using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>Brushes and pens that many shapes share; the selection colours come from the colour settings.</summary>
    public static class DrawingHelper
    {
        public static Brush SYRITIASelectedItemBrush => new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM));
        public static Brush SYRITIALockedItemBrush => new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM));
        public static Brush SelectedUnlockedItemBrush => SYRITIASelectedItemBrush;
        public static Brush SelectedLockedItemBrush => SYRITIALockedItemBrush;
        /// <summary>The yellow taxiway centre line.</summary>
        public static Pen TaxiCenterMarkingsPen => new Pen(Color.Yellow, 0.15f);
    }
}
