/*
 * Remembers the last taxiway path used for each link category and saves the whole dictionary to
 * the settings file with protobuf after every Set. GetLinkType folds path types into categories by
 * writing the shared linkType field, which Set and Get read right after calling it. For a category
 * not seen yet, Get falls back to the default settings list.
 */
using ProtoBuf;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using System.Collections.Generic;

namespace WelnoVex.AirportDesignEditor.ObjectProperties
{
    [ProtoContract]
    public class TaxiLinkLastSettings
    {
        [ProtoMember(1)]
        Dictionary<LinkType, TaxiwayPath> items = new Dictionary<LinkType, TaxiwayPath>();

        /// <summary>
        /// Not serialized; it only holds the category from the most recent GetLinkType call.
        /// </summary>
        LinkType linkType;
        
        public void Serialize()
        {
            using (var file = System.IO.File.Create(G.TaxiLinkLastSettingsFile))
            {
                ProtoBuf.Serializer.Serialize<TaxiLinkLastSettings>(file, this);
            }
        }

        public void Set(TaxiPathType pathType, TaxiwayPath path)
        {
            GetLinkType(pathType);
            if (items.ContainsKey(linkType))
            {
                items[linkType] = path;
            }
            else
            {
                items.Add(linkType, path);
            }
            Serialize();
        }

        public TaxiwayPath Get(TaxiPathType pathType)
        {
            GetLinkType(pathType);
            // A default fetched here is cached in memory but reaches disk only on a later Set.
            if (!items.ContainsKey(linkType))
            {
                items.Add(linkType, G.TaxiLinkDefaults.GetSettings(pathType).Path);
            }
            return items[linkType];
        }

        private void GetLinkType(TaxiPathType pathType)
        {
            switch (pathType)
            {
                // Types sharing a case share one remembered path, e.g. Set(Closed, p) then
                // Get(Taxi) returns p; a type not listed leaves linkType unchanged.
                case TaxiPathType.Taxi:
                case TaxiPathType.Closed:
                    linkType = LinkType.TC;
                    break;
                case TaxiPathType.Parking:
                case TaxiPathType.Path:
                    linkType = LinkType.AP;
                    break;
                case TaxiPathType.Runway:
                    linkType = LinkType.R;
                    break;
                case TaxiPathType.Vehicle:
                    linkType = LinkType.V;
                    break;
            }
        }
    }
}
