/*
 * Holds one shared StockOptionFlags object, created on first use of the class and replaceable
 * through the public setter.
 */
namespace WelnoVex.AirportDesignEditor.Helpers
{
    public static class StockDataServices
    {
        static StockDataServices()
        {
            StockOptionFlags = new Flightsim.Helpers.StockOptionFlags();
        }

        public static Flightsim.Helpers.StockOptionFlags StockOptionFlags { get; set; }
    }
}
