/*
 * Lists the periods at which a recurring check can run.
 */
namespace WelnoVex.General.General
{
    public enum CheckInterval { Hourly, Daily, Weekly, Monthly }
}
