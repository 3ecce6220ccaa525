namespace WelnoVex.Flightsim.Helpers
{
    /// <summary>Which stock data the editor loads with an airport.</summary>
    public class StockOptionFlags
    {
    }

    public static class BitMath
    {
        /// <summary>The bits firstBit to lastBit (0 the lowest) of value, shifted down.</summary>
        public static uint Unpack(uint value, int firstBit, int lastBit)
        {
            var width = lastBit - firstBit + 1;
            return (value >> firstBit) & (width >= 32 ? uint.MaxValue : (1u << width) - 1);
        }
    }
}
