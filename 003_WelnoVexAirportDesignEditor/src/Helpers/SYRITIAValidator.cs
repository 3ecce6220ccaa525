using System.Collections.Generic;
using System.Linq;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.IssueHandling;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>
    /// Checks an airport's taxiway network and gives a SYRITIAFault for each fault it finds, with
    /// the SYRITIAFaultType name as FaultType (the issue catalogue's Id for the check):
    /// Orphan_Node, a taxi point that no path uses; Orphan_Parking, a parking spot that no path
    /// links; Open_Link, a path to nowhere (an end that names no point or parking spot, or a dead
    /// end within OpenLinkDistance metres of another point it does not join); Link_Overlap, two
    /// paths over each other (the same two ends, or leaving one end on the same bearing unless
    /// IgnoreParallels). A check runs unless its catalogue record is inactive.
    /// </summary>
    public static class SYRITIAValidator
    {
        public static List<SYRITIAFault> Validate(Airport airport, FaultSettingEventArgs settings)
        {
            var faults = new List<SYRITIAFault>();
            if (airport == null) return faults;
            List<TaxiwayPoint> points = items<TaxiwayPoint>(airport, SceneryObjectType.TaxiwayPointCollection);
            List<TaxiwayParking> parkings = items<TaxiwayParking>(airport, SceneryObjectType.TaxiwayParkingCollection);
            List<TaxiwayPath> paths = items<TaxiwayPath>(airport, SceneryObjectType.TaxiwayPathCollection);
            var method = FSEnvironment.CoordMathMethod;
            System.Func<TaxiwayPath, int, SceneryBase> node = (path, index) => path.PathType == TaxiPathType.Parking && index == path.PathEnd
                ? (SceneryBase)parkings.FirstOrDefault(p => p.Index == index) : points.FirstOrDefault(p => p.Index == index);
            System.Func<TaxiwayPoint, List<TaxiwayPath>> pointLinks = point =>
                paths.Where(p => p.PathStart == point.Index || (p.PathEnd == point.Index && p.PathType != TaxiPathType.Parking)).ToList();

            if (runs(SYRITIAFaultType.Orphan_Node))
                foreach (TaxiwayPoint point in points.Where(p => pointLinks(p).Count == 0))
                    add(faults, SYRITIAFaultType.Orphan_Node, point, "Taxi point " + point.Index + " is used by no path");
            if (runs(SYRITIAFaultType.Orphan_Parking))
                foreach (TaxiwayParking parking in parkings.Where(k => !paths.Any(p => p.PathType == TaxiPathType.Parking && p.PathEnd == k.Index)))
                    add(faults, SYRITIAFaultType.Orphan_Parking, parking, "Parking " + parking.ParkingName + " " + parking.Number + " has no taxi path linked to it");
            if (runs(SYRITIAFaultType.Open_Link))
                foreach (TaxiwayPath path in paths)
                {
                    SceneryBase start = node(path, path.PathStart), end = node(path, path.PathEnd);
                    if (start == null || end == null)
                    {
                        add(faults, SYRITIAFaultType.Open_Link, path, "Taxi path " + path.PathStart + "-" + path.PathEnd + " leads to a point that does not exist", start ?? end);
                        continue;
                    }
                    foreach (TaxiwayPoint open in new[] { start, end }.OfType<TaxiwayPoint>().Where(p => pointLinks(p).Count == 1))
                        if (points.Any(p => p != open && p != start && p != end && FSCoordMath.DistanceBetweenPoints(open, p, method) <= settings.OpenLinkDistance))
                            add(faults, SYRITIAFaultType.Open_Link, path, "Taxi path " + path.PathStart + "-" + path.PathEnd + " ends at point " + open.Index + " short of the point beside it");
                }
            if (runs(SYRITIAFaultType.Link_Overlap))
                for (int i = 0; i < paths.Count; i++)
                    for (int j = i + 1; j < paths.Count; j++)
                        if (overlap(paths[i], paths[j], node, settings.IgnoreParallels))
                            add(faults, SYRITIAFaultType.Link_Overlap, paths[j], "Taxi path " + paths[j].PathStart + "-" + paths[j].PathEnd + " lies over path " + paths[i].PathStart + "-" + paths[i].PathEnd);
            return faults;
        }

        private static bool overlap(TaxiwayPath a, TaxiwayPath b, System.Func<TaxiwayPath, int, SceneryBase> node, bool ignoreParallels)
        {
            SceneryBase a1 = node(a, a.PathStart), a2 = node(a, a.PathEnd), b1 = node(b, b.PathStart), b2 = node(b, b.PathEnd);
            if (a1 == null || a2 == null || b1 == null || b2 == null) return false;
            if ((a1 == b1 && a2 == b2) || (a1 == b2 && a2 == b1)) return true;
            if (ignoreParallels) return false;
            // Two paths leaving a shared end on the same bearing lie one over the other.
            foreach (SceneryBase shared in new[] { a1, a2 }.Where(n => n == b1 || n == b2))
            {
                SceneryBase aOther = shared == a1 ? a2 : a1, bOther = shared == b1 ? b2 : b1;
                double difference = System.Math.Abs(FSCoordMath.BearingBetweenPoints(shared.Position, aOther.Position, FSEnvironment.CoordMathMethod)
                    - FSCoordMath.BearingBetweenPoints(shared.Position, bOther.Position, FSEnvironment.CoordMathMethod));
                if (System.Math.Min(difference, 360 - difference) < 0.5) return true;
            }
            return false;
        }

        private static bool runs(SYRITIAFaultType type)
        {
            FSIssueRecord record;
            return !FSUtil.IssueCatalog.TryGetValue(type.ToString(), out record) || record.Active;
        }

        private static void add(List<SYRITIAFault> faults, SYRITIAFaultType type, SceneryBase item, string description, SceneryBase near = null)
        {
            // A path to nowhere has no shape of its own: its existing end stands for it on the map.
            faults.Add(new SYRITIAFault(type.ToString(), (item.Tag ?? near?.Tag) as SYRITIAShapeBase, description, item));
        }

        private static List<T> items<T>(Airport airport, SceneryObjectType collection) where T : SceneryBase
        {
            return airport.Items.Where(c => c.Type == collection).SelectMany(c => c.Items).OfType<T>().ToList();
        }
    }
}
