using System.Collections.Generic;
using System.Windows.Forms;

namespace WelnoVex.Flightsim.Interface
{
    /// <summary>
    /// A custom ground polygon or line, edited and compiled by the ground-poly library: the
    /// object goes to it as a string array (SerializeFor...) and comes back the same way.
    /// </summary>
    public interface ICustomGroundObject
    {
        /// <summary>The ground-poly layer, 5 to 62.</summary>
        int GpLayer { get; set; }

        bool IsValid { get; }

        /// <summary>The record the library last confirmed, as its compile reads it.</summary>
        IList<string> GpConfirmEditData { get; }

        DataObject SerializeForGpEdit();

        DataObject SerializeForGpUpdate();

        void DeSerializeFromGpEditor(DataObject saveData);

        void GenerateView(string viewName);
    }
}
