using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Interface;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.Flightsim.Scenery.SceneryElement
{
    /// <summary>
    /// What the custom ground polygon and line share: the items are the vertices; GpData is the
    /// record the ground-poly library last returned (its GP.toStringArray: ID, type, layer, then
    /// type, texture, back texture, line type, line width, back width, material, group, the line
    /// points, the polys, "-1"). The library takes ID, type, layer, the vertex count and one
    /// "lat|lon" per vertex in radians, followed by that record's own data when there is one.
    /// </summary>
    [Serializable]
    public abstract class CustomGroundObject : SceneryObject.SceneryObject, ICustomGroundObject
    {
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        public string GpId { get; set; } = Guid.NewGuid().ToString();

        public int GpLayer { get; set; } = 24;

        public string[] GpData { get; set; }

        protected abstract int GpType { get; }

        protected abstract int MinimumVertices { get; }

        public bool IsValid
        {
            get
            {
                return Items.Count >= MinimumVertices && GpLayer >= 5 && GpLayer <= 62
                       && (GpData == null || (GpData.Length >= 14 && GpData[GpData.Length - 1].Trim() == "-1"));
            }
        }

        public IList<string> GpConfirmEditData
        {
            get { return GpData ?? new string[0]; }
        }

        /// <summary>Opens the object in the library's editor.</summary>
        public DataObject SerializeForGpEdit()
        {
            return new DataObject(ToGpStrings(GpType));
        }

        /// <summary>Has the library refit the object to its vertices without showing the editor.</summary>
        public DataObject SerializeForGpUpdate()
        {
            return new DataObject(ToGpStrings(-1));
        }

        public string[] ToGpStrings(int type)
        {
            var data = new List<string> { GpId, type.ToString(Inv), GpLayer.ToString(Inv), Items.Count.ToString(Inv) };
            data.AddRange(Items.Select(v => v.Position.Latitude.Radians.ToString("R", Inv) + "|" + v.Position.Longitude.Radians.ToString("R", Inv)));
            if (GpData != null) data.AddRange(GpData.Skip(3));
            return data.ToArray();
        }

        /// <summary>Takes the record the library confirmed: layer, textures and widths.</summary>
        public void DeSerializeFromGpEditor(DataObject saveData)
        {
            var data = saveData.GetData(typeof(string[])) as string[];
            if (data == null || data.Length < 14) return;
            GpData = data;
            GpLayer = int.Parse(data[2], Inv);
            FromGpRecord(data[4], data[5], data[6], float.Parse(data[7], Inv), float.Parse(data[8], Inv));
        }

        protected abstract void FromGpRecord(string texture, string backTexture, string lineType, float lineWidth, float backWidth);
    }

    [Serializable]
    public class CustomGroundPoly : CustomGroundObject
    {
        public CustomGroundPoly()
        {
            Type = SceneryObjectType.CustomGroundPoly;
            Compiler = SceneryFile.SceneryFile.FSCompiler.SYRITIA;
        }

        public string MainTexture { get; set; } = string.Empty;

        public string OutLineTexture { get; set; } = string.Empty;

        public float OutLineWidth { get; set; }

        public int Transparency { get; set; }

        protected override int GpType
        {
            get { return 0; }
        }

        protected override int MinimumVertices
        {
            get { return 3; }
        }

        protected override void FromGpRecord(string texture, string backTexture, string lineType, float lineWidth, float backWidth)
        {
            MainTexture = texture;
            OutLineTexture = backTexture;
            OutLineWidth = backWidth;
        }
    }

    [Serializable]
    public class CustomGroundLine : CustomGroundObject
    {
        public CustomGroundLine()
        {
            Type = SceneryObjectType.CustomGroundLine;
            Compiler = SceneryFile.SceneryFile.FSCompiler.SYRITIA;
        }

        public string MainTexture { get; set; } = string.Empty;

        /// <summary>The line's pattern in its texture.</summary>
        public string TextureType { get; set; } = string.Empty;

        public float MainLineWidth { get; set; } = 1;

        public string BackingOutlineTexture { get; set; } = string.Empty;

        public float BackingOutlineWidth { get; set; }

        protected override int GpType
        {
            get { return 1; }
        }

        protected override int MinimumVertices
        {
            get { return 2; }
        }

        protected override void FromGpRecord(string texture, string backTexture, string lineType, float lineWidth, float backWidth)
        {
            MainTexture = texture;
            BackingOutlineTexture = backTexture;
            TextureType = lineType;
            MainLineWidth = lineWidth;
            BackingOutlineWidth = backWidth;
        }
    }
}
