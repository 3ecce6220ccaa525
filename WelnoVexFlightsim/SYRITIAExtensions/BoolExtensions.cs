namespace WelnoVex.Flightsim.SYRITIAExtensions
{
    public static class BoolExtensions
    {
        /// <summary>"Yes" or "No", as the lists show a flag.</summary>
        public static string YesNo(this bool value)
        {
            return value ? "Yes" : "No";
        }
    }
}
