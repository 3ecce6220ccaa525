namespace WelnoVex.AirportDesignEditor.UserControls
{
    using System;
    using System.Collections.Generic;
    using System.Windows.Forms;
    using System.Drawing;
    using VisualHint.SmartPropertyGrid;
    using PropertyGrid = VisualHint.SmartPropertyGrid.PropertyGrid;
    using WelnoVex.Flightsim.Enumerations;
    using WelnoVex.Flightsim.Types;
    using WelnoVex.Flightsim.Common;
    using WelnoVex.Flightsim.Scenery.SceneryObject;
    using WelnoVex.Flightsim.Scenery.SceneryElement;
    using WelnoVex.AirportDesignEditor.Helpers;
    using WelnoVex.AirportDesignEditor.Shapes;

    public class FaultPropertyGrid : PropertyGrid
    {
        private PropertyEnumerator catEnum;
        private PropertyEnumerator propEnum;
        private FSIssue fault;

        public void Initialize()
        {
            this.CommentsVisibility = false;
            this.BackColor = System.Drawing.Color.AliceBlue;
            this.GridBackColor = System.Drawing.Color.AliceBlue;
            this.NavigationKeyMode = PropertyGrid.NavigationKeyModes.NAVIGATE_LIKE_EXCEL;
            this.TabKeyNavigationMode = PropertyGrid.TabKeyNavigationModes.TAB_KEY_NAVIGATES;
            this.RegisterFeelAttachment(typeof(bool), "checkbox");
            this.RegisterLookAttachment(typeof(bool), typeof(PropertyCheckboxLook));
            this.ToolbarVisibility = false;
        }

        public void FaultChanged(FSIssue pFault)
        {
            Clear();

            fault = pFault;

            catEnum = AppendRootCategory(1, fault.ElementName);
            int propNumber = 0;

            foreach (var faultproperty in getFaultProperties2Edit())
            {                
                propEnum = AppendProperty(catEnum, propNumber, faultproperty.PropertyName, fault.SceneryElement, faultproperty.PropertyType, "");

                propNumber++;
            }
        }

        private List<FaultPropertyData> getFaultProperties2Edit()
        {
            List<FaultPropertyData> rv = new List<FaultPropertyData>();
            if (fault.IssuePropertyData == "")
                return rv;

            var ipdSplitted = fault.IssuePropertyData.Split(new char[] { '#' });
            foreach (string s in ipdSplitted)
            {
                var ipddata = s.Split(new char[] { '~' });
                FaultPropertyData faultProperties = new FaultPropertyData { PropertyType = ipddata[0], PropertyName = ipddata[1] };
                rv.Add(faultProperties);
            }

            return rv;
        }
    }
}
