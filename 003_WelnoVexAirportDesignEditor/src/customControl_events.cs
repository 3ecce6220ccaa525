/*
 * Declares delegate types for the editor's events, each fixing the parameters a handler receives.
 * Most pass the affected item or a value, such as a scenery object, a file path, a direction with
 * its amount, or a selection string. EditObjectDelegate, DeleteObjectDelegate, FpaClosingDelegate
 * and ReverseLinkDirectionDeletate take no parameters.
 */
using WelnoVex.Flightsim.Scenery;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using AirportRecord = WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.AirportDesignEditor
{
  public delegate void OpenStockAirportDelegate(AirportSelectedEventArgs e);

  public delegate void OpenBglFileDelegate(string filePath);

  // airport background image files
  public delegate void AddImageDelegate(BackGroundImage image);

  public delegate void GlideSlopeChangedDelegate(GlideSlope glideSlope, bool add);

  public delegate void DmeChangedDelegate(DME dme, bool add);

  public delegate void NewObjectCanceledDelegate(SceneryBase newObject);

  public delegate void EditObjectDelegate();

  public delegate void PropertyChangedDelegate(SceneryBase sceneryObject);

  public delegate void DeleteObjectDelegate();

  /// <summary>
  /// Enumerations resolves to WelnoVex.AirportDesignEditor.Enumerations because this delegate sits
  /// in the enclosing namespace.
  /// </summary>
  public delegate void DirectionChangedDelegate(Enumerations.SYRITIADirection direction, double value);

  public delegate void LoadAllCompletedDelegate(bool result);

  public delegate void FpaClosingDelegate();

  public delegate void ValueChangedDelegate(double value);

  public delegate void AddTaxinameDelegate(AirportRecord.TaxiwayName name);

  public delegate void SelectionChangedDelegate(string selection);

  public delegate void ReverseLinkDirectionDeletate();

}
