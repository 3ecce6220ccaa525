/*
 * Records which taxiway point indices from 0 to 3999 are taken in one shared flag array.
 * BuildIndex refills the flags from U.GetTaxiPointList, GetIndex claims the lowest free slot, and
 * ReIndex closes gaps by moving the highest-indexed point into each free slot and rewriting path
 * references to it. Initialize or BuildIndex must run first so the array exists. TaxiSignArgs
 * groups a sign label, parse status and symbol bitmap.
 */
using System.Collections.Generic;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    public static class TaxiPointIndexer
    {
        /// <summary>
        /// A true entry marks an index as taken; point indices of 4000 or more are never recorded.
        /// </summary>
        static bool[] indexList;

        public static void Initialize()
        {
            indexList = new bool[4000];
        }

        public static void BuildIndex()
        {
            indexList = new bool[4000];

            List<TaxiwayPoint> pointList = U.GetTaxiPointList();
            if (pointList.Count == 0)
                return;

            foreach (TaxiwayPoint point in pointList)
            {
                if (point.Index < 4000)
                    indexList[point.Index] = true;
            }
        }

        public static int GetIndex()
        {
            for (int i = 0; i < 4000; i++)
            {
                if (indexList[i] == false)
                {
                    indexList[i] = true;
                    // Marking the slot here stops the next call from returning it again; -1 means
                    // all 4000 slots are taken.
                    return i;
                }
            }

            return -1;
        }

        public static int HighestIndexUsed()
        {
            for (int i = 3999; i >= 0; i--)
            {
                if (indexList[i])
                    return i;
            }

            return -1;
        }

        public static void ReIndex()
        {
            BuildIndex();

            List<TaxiwayPoint> pointList = U.GetTaxiPointList();
            if (pointList.Count == 0)
                return;

            List<TaxiwayPath> taxiPathList = U.GetTaxiPathList();

            for (int i = 0; i < 4000; i++)
            {
                // if the index is already in use, skip it
                if (indexList[i])
                    continue;

                // Recomputed on every free slot, since each move lowers it. Example: with points
                // 0, 1 and 3, point 3 moves to 2, then at i = 3 the highest used is 2 and the loop
                // returns.
                int indexToFind = HighestIndexUsed();

                if (i > indexToFind)
                    return;

                // find the point with the highest index
                foreach (TaxiwayPoint point in pointList)
                {
                    if (point.Index != indexToFind)
                        continue;

                    // change all references to this point to the new index
                    foreach (TaxiwayPath path in taxiPathList)
                    {
                        if (path.PathStart == indexToFind)
                            path.PathStart = i;

                        if (path.PathType == TaxiPathType.Parking)
                            continue;

                        if (path.PathEnd == indexToFind)
                            path.PathEnd = i;
                    }

                    // re-assign the index
                    point.Index = i;
                    indexList[i] = true;
                    indexList[indexToFind] = false;
                }
            }
        }
    }


    public struct TaxiSignArgs
    {
        public string Label { get; set; }
        public TaxiSignParseStatus ParseStatus { get; set; }
        public System.Drawing.Bitmap Symbols { get; set; }
    }
}
