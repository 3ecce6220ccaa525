using System.ComponentModel;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.AirportDesignEditor
{
  /// <summary>The stock airport picked to be opened; Cancel tells that the user kept the open project.</summary>
  public class AirportSelectedEventArgs : CancelEventArgs
  {
    public FSNameRecord NameRecord { get; set; }
  }
}
