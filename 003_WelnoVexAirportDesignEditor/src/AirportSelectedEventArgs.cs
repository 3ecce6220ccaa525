using System;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.AirportDesignEditor
{
  /// <summary>The stock airport picked to be opened.</summary>
  public class AirportSelectedEventArgs : EventArgs
  {
    public FSNameRecord NameRecord { get; set; }
  }
}
