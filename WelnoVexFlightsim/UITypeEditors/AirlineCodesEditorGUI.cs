using System.Collections.Generic;

namespace WelnoVex.Flightsim.UITypeEditors
{
    /// <summary>The airline codes the parking spots' airline-code editor offers.</summary>
    public static class AirlineCodesEditorGUI
    {
        public static List<string> Airlines { get; set; } = new List<string>();
    }
}
