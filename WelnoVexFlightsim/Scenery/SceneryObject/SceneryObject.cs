using System;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.Flightsim.Scenery.SceneryObject
{
    /// <summary>
    /// An object placed in the scenery, as opposed to the file that holds it; the kinds of
    /// objects derive from it.
    /// </summary>
    [Serializable]
    public partial class SceneryObject : SceneryBase
    {
        // Members below were appended for the placed objects (the BGL SceneryObject record: a
        // position, attitude and flags holding one library object, effect, building or trigger).

        public double Pitch { get; set; }

        public double Bank { get; set; }

        /// <summary>The altitude is above ground rather than above sea level.</summary>
        public bool IsAGL { get; set; } = true;

        public ImageComplexity ImageComplexity { get; set; } = ImageComplexity.Normal;

        public bool NoShadow { get; set; }

        public bool NoFog { get; set; }

        public bool NoCrash { get; set; }

        public bool NoAutogenSuppress { get; set; }

        /// <summary>The user locked the object (LockStatus follows it).</summary>
        public bool UserLocked { get; set; }

        /// <summary>The file the object was read from.</summary>
        public string SourceFile { get; set; } = string.Empty;

        /// <summary>The description the generic-building database gives the object.</summary>
        public string DatabaseName { get; set; } = string.Empty;

        /// <summary>
        /// An id for what the object shows, the same for equal objects: a GUID made from the
        /// type and property values of its items (of the object itself when it has none).
        /// </summary>
        public string ObjectID()
        {
            var text = new StringBuilder();
            foreach (var part in Items.Count > 0 ? Items.Cast<object>() : new object[] { this })
            {
                text.Append(part.GetType().Name);
                foreach (var p in part.GetType().GetProperties().Where(p => p.DeclaringType != typeof(SceneryBase) && p.DeclaringType != typeof(SceneryObject) && p.GetIndexParameters().Length == 0).OrderBy(p => p.Name))
                {
                    var v = p.GetValue(part);
                    if (v == null || v is SceneryBase || v is System.Collections.ICollection) continue;
                    text.Append('|').Append(p.Name).Append('=').Append(Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture));
                }
            }
            using (var md5 = MD5.Create())
            {
                return new Guid(md5.ComputeHash(Encoding.UTF8.GetBytes(text.ToString()))).ToString().ToUpperInvariant();
            }
        }
    }
}
