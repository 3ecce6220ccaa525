/*
 * Declares a public class that has no members and does nothing.
 */
namespace WelnoVex.AirportDesignEditor.Helpers
{
    public class MainFormEventServices
    {
    }
}
