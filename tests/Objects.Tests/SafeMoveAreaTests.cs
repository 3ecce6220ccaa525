/*
 * Checks that a stock TACAN's safe-move area under target version P35 is a circle of 29 NM radius.
 * Its width must be 2 × 29 × 1852 = 107416 m, with up to 20 m more allowed. The global
 * TargetVersion is restored in finally, so other tests in the Editor collection see the value they
 * had.
 */
using Editor.Tests;
using UMD.HCIL.Piccolo;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using Xunit;

namespace Objects.Tests
{
    [Collection("Editor")]
    public class SafeMoveAreaTests
    {
        public SafeMoveAreaTests(EditorFixture editor)
        {
        }

        /// <summary>Prepar3D v4 (P35) gives a stock TACAN the 29 nautical mile safe-move circle that FSX gives it.</summary>
        [Fact]
        public void StockTacanGetsItsSafeMoveAreaUnderPrepar3Dv4()
        {
            FSVersion saved = FSEnvironment.TargetVersion;
            try
            {
                FSEnvironment.TargetVersion = FSVersion.P35;
                var area = new SYRITIASafeMoveArea(new PCanvas());
                area.SetPosition(new Tacan { IsStock = true, StockLocation = new FSPoint(47.45, -122.3) });
                Assert.InRange(area.Bounds.Width, 2 * 29 * 1852f, 2 * 29 * 1852f + 20);
            }
            finally
            {
                FSEnvironment.TargetVersion = saved;
            }
        }
    }
}
