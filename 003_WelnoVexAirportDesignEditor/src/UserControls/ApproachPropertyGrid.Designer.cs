namespace WelnoVex.AirportDesignEditor.UserControls
{
    using System;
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

    internal class ApproachPropertyGrid : PropertyGrid
    {
        private PropertyEnumerator catEnum;
        private PropertyEnumerator propEnum;
        private SceneryBase currentObject;
        private Leg leg;
        private SYRITIAApproachElement syritiaLeg;

        public void Initialize(SceneryBase sceneryObject)
        {
            Clear();
            this.CommentsVisibility = false;
            this.CommentsBackColor = Color.LightYellow;
            this.CommentsForeColor = Color.Black;
            this.CommentsHeight = 50;

            currentObject = sceneryObject;

            switch (sceneryObject.Type)
            {
                case SceneryObjectType.Approach:
                    Flightsim.Scenery.SceneryObject.AirportRecord.Approach appr = (Flightsim.Scenery.SceneryObject.AirportRecord.Approach)sceneryObject;

                    catEnum = AppendRootCategory(101, "Approach: " + appr.Name);
                    propEnum = AppendProperty(catEnum, 102, "Type", sceneryObject, "ApproachType", "Type of approach");
                    propEnum = AppendProperty(catEnum, 103, "Rwy #", sceneryObject, "RunwayNumber", "Runway number that approach is attached to");
                    propEnum = AppendProperty(catEnum, 104, "Rwy Des", sceneryObject, "RunwayDesignator", "Designator for runway");
                    propEnum = AppendProperty(catEnum, 105, "Suffix", sceneryObject, "Suffix", "Single character identifier");
                    propEnum = AppendProperty(catEnum, 106, "GPS Overlay", sceneryObject, "GpsOverlay", "Has GPS Overlay?");
                    propEnum.Property.Feel = GetRegisteredFeel("checkbox");
                    propEnum.Property.Look = new PropertyCheckboxLook();
                    propEnum.Property.Value.ResetDisplayedValues("", "");
                    propEnum = AppendProperty(catEnum, 107, "Fix Type", sceneryObject, "FixType", "Type of Final Approach Fix [FAF]");
                    propEnum = AppendProperty(catEnum, 108, "Fix Region", sceneryObject, "Region", "Region of Final Approach Fix [FAF]");
                    propEnum.Property.Value.ReadOnly = true;
                    propEnum = AppendProperty(catEnum, 109, "Fix Ident", sceneryObject, "FixIdent", "Final Approach Fix [FAF] Ident");
                    propEnum = AppendProperty(catEnum, 111, "Appr Alt " + DefinedUnits.Altitude.ToString(), sceneryObject, "ApproachAltitude", "Altitude for final approach in " + DefinedUnits.Altitude.ToString());
                    propEnum = AppendProperty(catEnum, 112, "Missed Alt " + DefinedUnits.Altitude.ToString(), sceneryObject, "MissedAltitude", "Missed approach altitude in " + DefinedUnits.Altitude.ToString());
                    propEnum = AppendSubCategory(catEnum, 165, "Heading & Default Turn");
                    propEnum = AppendProperty(catEnum, 110, "Heading Deg", sceneryObject, "Heading", "Final course heading in degrees.  Must be between 0 & 360");
                    propEnum.Property.Value.Validator = new PropertyValidatorMinMax(0.0, 360.0);
                    propEnum = AppendProperty(catEnum, 163, "Rwy Heading", sceneryObject, "RunwayHeading", "Heading of Runway that the approach belongs to");
                    propEnum.Property.Value.ReadOnly = true;
                    propEnum = AppendProperty(catEnum, 164, "Default Turn", sceneryObject, "MapTurnDirection", "Direction that ATC will send aircraft on default (non-published) missed approach");
                    break;

                case SceneryObjectType.FinalLeg:
                    leg = (Leg)currentObject;
                    syritiaLeg = leg.Tag != null ? (SYRITIAApproachElement)leg.Tag : null;
                    string legName = "Approach Leg: " + leg.LegType.ToString();
                    catEnum = AppendRootCategory(201, legName);
                    displayLegProperties();
                    break;

                case SceneryObjectType.DmeArc:
                    catEnum = AppendRootCategory(301, "DME Arc");
                    propEnum = AppendProperty(catEnum, 302, "Region", sceneryObject, "Region", "Region of DME");
                    propEnum = AppendProperty(catEnum, 303, "Ident", sceneryObject, "Ident", "Ident of associated navaid");
                    propEnum = AppendProperty(catEnum, 304, "Radial Deg", sceneryObject, "Radial", "Angle of arc in degrees from DME.  Must be between 0 & 360");
                    propEnum.Property.Value.Validator = new PropertyValidatorMinMax(0.0f, 360.0f);
                    propEnum.Property.Feel = GetRegisteredFeel("editupdown");
                    propEnum = AppendProperty(catEnum, 305, "Distance " + DefinedUnits.Distance.ToString(), sceneryObject, "Distance", "Distance from DME in " + DefinedUnits.Distance.ToString());
                    break;

                case SceneryObjectType.MissedLeg:
                    leg = (Leg)currentObject;
                    syritiaLeg = leg.Tag != null ? (SYRITIAApproachElement)leg.Tag : null;
                    legName = "Missed Approach Leg: " + leg.LegType.ToString();
                    catEnum = AppendRootCategory(401, legName);
                    displayLegProperties();
                    break;

                case SceneryObjectType.Transition:
                    catEnum = AppendRootCategory(501, "Transition");
                    propEnum = AppendProperty(catEnum, 502, "Type", sceneryObject, "TransitionType", "Type of transition");
                    propEnum = AppendProperty(catEnum, 503, "Fix Type", sceneryObject, "FixType", "Type of initial approach fix [IAF]");
                    propEnum = AppendProperty(catEnum, 504, "FixRegion", sceneryObject, "Region", "Initial approach fix [IAF] region");
                    propEnum = AppendProperty(catEnum, 505, "Fix Ident", sceneryObject, "FixIdent", "Initial approach fix [IAF] ident");
                    propEnum = AppendProperty(catEnum, 506, "Altitude " + DefinedUnits.Altitude.ToString(), sceneryObject, "Altitude", "Altitude of the first leg of the transition in " + DefinedUnits.Altitude.ToString());
                    break;

                case SceneryObjectType.TRANSITIONLEG:
                    leg = (Leg)currentObject;
                    syritiaLeg = leg.Tag != null ? (SYRITIAApproachElement)leg.Tag : null;
                    legName = "Transition Leg: " + leg.LegType.ToString();
                    catEnum = AppendRootCategory(601, legName);
                    displayLegProperties();
                    break;

            }
        }

        protected override void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            int id = e.PropertyEnum.Property.Id;

            if (e.PropertyEnum.Property.Id == 714)
            {
                PropertyEnumerator eDist = FindProperty(715);
                PropertyEnumerator eTime = FindProperty(716);

                if ((LegBasis)e.PropertyEnum.Property.Value.GetValue() == LegBasis.DISTANCE)
                {
                    ShowProperty(eDist, true);
                    ShowProperty(eTime, false);
                }
                else
                {
                    ShowProperty(eDist, false);
                    ShowProperty(eTime, true);
                }
            }

            G.CurrentProjectSettings.CompileAirport = true;
            G.ProjectIsDirty = true;
            if (syritiaLeg != null) syritiaLeg.Draw(Enumerations.DrawType.Normal);

            base.OnPropertyChanged(e);
        }

        protected override void OnInPlaceCtrlVisible(InPlaceCtrlVisibleEventArgs e)
        {
            if (e.PropertyEnum.Property.Id == 714)
            {
                ((PropInPlaceList)e.InPlaceCtrl).RealtimeChange = true;
            }

            base.OnInPlaceCtrlVisible(e);
        }

        private void displayLegProperties()
        {
            switch (leg.LegType)
            {
                case LegType.FC:
                    requiredCategory();
                    legFix();
                    legTurnDirection();
                    legRecomendedFix();
                    legTheta();
                    legRho();
                    legCourse();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legAlt1();
                    }
                    break;

                case LegType.FD:
                    requiredCategory();
                    legCourse();
                    legAlt1();
                    break;

                case LegType.CI:
                    requiredCategory();
                    legRecomendedFix();
                    legCourse();
                    legDistance();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legAlt1();
                    }
                    break;

                case LegType.TF:
                    requiredCategory();
                    legFix();
                    legFlyOver();
                    legCourse();
                    legDistance();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legTurnDirection();
                        legRecomendedFix();
                        legTheta();
                        legRho();
                        legAlt1();
                        legAlt2();
                    }
                    break;

                case LegType.CA:
                    requiredCategory();
                    legCourse();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legTurnDirection();
                        legRecomendedFix();
                        legAlt1();
                    }
                    break;

                case LegType.HA:
                    requiredCategory();
                    legRecomendedFix();
                    legTheta();
                    legCourse();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legTurnDirection();
                        legAlt1();
                    }
                    break;

                case LegType.PI:
                    requiredCategory();
                    legFix();
                    legFlyOver();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legTurnDirection();
                        legAlt1();
                    }
                    break;

                case LegType.RF:
                    requiredCategory();
                    legFix();
                    legRecomendedFix();
                    legCourse();
                    legAlt1();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legTurnDirection();
                        legTheta();
                        legRho();
                    }
                    break;

                case LegType.AF:
                    requiredCategory();
                    legFix();
                    legFlyOver();
                    legRecomendedFix();
                    legCourse();
                    legDistance();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legTurnDirection();
                        legTheta();
                        legRho();
                        legAlt1();
                    }
                    break;

                case LegType.DF:
                    requiredCategory();
                    legFix();
                    legRecomendedFix();
                    legCourse();
                    legDistance();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legFlyOver();
                        legTurnDirection();
                        legTheta();
                        legRho();
                        legAlt1();
                    }
                    break;

                case LegType.IF:
                    requiredCategory();
                    legFix();
                    legRecomendedFix();
                    legCourse();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legTheta();
                        legRho();
                        legAlt1();
                    }
                    break;
                
                case LegType.TA:
                    requiredCategory();
                    legFix();
                    legTurnDirection();
                    legCourse();
                    legLegBasis();
                    legAlt1();
                    break;
                
                case LegType.FA:
                    requiredCategory();
                    legFix();
                    legTurnDirection();
                    legCourse();
                    legLegBasis();
                    legAlt1();
                    break;
                
                case LegType.VA:
                    requiredCategory();
                    legFix();
                    legTurnDirection();
                    legCourse();
                    legLegBasis();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legRecomendedFix();
                        legTheta();
                        legRho();
                        legAlt1();
                    }
                    break;

                case LegType.HM:
                    requiredCategory();
                    legFix();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legRecomendedFix();
                        legTheta();
                        legRho();
                        legAlt1();
                        legAlt2();
                    }
                    break;
                
                case LegType.HF:
                    requiredCategory();
                    legFix();
                    legTurnDirection();
                    legRecomendedFix();
                    legTheta();
                    legRho();
                    legCourse();
                    legLegBasis();
                    legAlt1();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legFlyOver();
                    }
                    break;
                
                case LegType.HT:
                    requiredCategory();
                    legFix();
                    legTurnDirection();
                    legRecomendedFix();
                    legTheta();
                    legLegBasis();
                    legCourse();
                    legAlt1();
                    break;

                case LegType.PT:
                    requiredCategory();
                    legFix();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legFlyOver();
                        legTurnDirection();
                        legRecomendedFix();
                        legTheta();
                        legRho();
                        legCourse();
                        legLegBasis();
                        legAlt1();
                    }
                    break;

                case LegType.VT:
                    requiredCategory();
                    legCourse();
                    legAlt1();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legTurnDirection();
                    }
                    break;

                case LegType.CR:
                    requiredCategory();
                    legCourse();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legTurnDirection();
                        legLegBasis();
                        legAlt1();
                    }
                    break;

                case LegType.FT:
                    requiredCategory();
                    legCourse();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legTurnDirection();
                        legAlt1();
                    }
                    break;

                case LegType.AC:
                    requiredCategory();
                    legCourse();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legTurnDirection();
                        legAlt1();
                    }
                    break;

                case LegType.FM:
                    requiredCategory();
                    legCourse();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legTurnDirection();
                        legAlt1();
                    }
                    break;

                case LegType.AR:
                    requiredCategory();
                    legRecomendedFix();
                    legTheta();
                    legCourse();
                    if (SYRITIAEnvironment.ShowOptionalLegProperties)
                    {
                        optionalCategory();
                        legTurnDirection();
                        legAlt1();
                    }
                    break;

            }
        }


        private void informationCategory()
        {
            propEnum = AppendSubCategory(catEnum, 52, "Information");
        }

        private void optionalCategory()
        {
            propEnum = AppendSubCategory(catEnum, 51, "Optional");
        }

        private void requiredCategory()
        {
            propEnum = AppendSubCategory(catEnum, 50, "Required");
        }

        private void legFix()
        {
            propEnum = AppendProperty(catEnum, 702, "Fix Type", currentObject, "FixType", "Type of fix");
            propEnum = AppendProperty(catEnum, 703, "Fix Region", currentObject, "Region", "Region code for fix");
            propEnum = AppendProperty(catEnum, 704, "Fix Ident", currentObject, "FixIdent", "Five character fix ident");
        }

        private void legFlyOver()
        {
            propEnum = AppendProperty(catEnum, 705, "Fly Over", currentObject, "FlyOver", "True to fly over given point, false to fly by");
            propEnum.Property.Feel = GetRegisteredFeel("checkbox");
            propEnum.Property.Look = new PropertyCheckboxLook();
            propEnum.Property.Value.ResetDisplayedValues("", "");
        }

        private void legTurnDirection()
        {
            propEnum = AppendProperty(catEnum, 706, "Turn Dir", currentObject, "TurnDirection", "Direction of turn related to leg");
        }

        private void legRecomendedFix()
        {
            propEnum = AppendProperty(catEnum, 707, "Rec Type", currentObject, "RecommendedType", "Type of 'target' for this leg");
            ShowProperty(propEnum, true);
            propEnum = AppendProperty(catEnum, 708, "Rec Region", currentObject, "RecommendedRegion", "Region associated with leg");
            ShowProperty(propEnum, true);
            propEnum = AppendProperty(catEnum, 709, "Rec Ident", currentObject, "RecommendedIdent", "Ident associated with leg");
            ShowProperty(propEnum, true);
        }

        private void legTheta()
        {
            propEnum = AppendProperty(catEnum, 710, "Theta Deg", currentObject, "Theta", "Heading in degrees.  Must be between 0 & 360");
            propEnum.Property.Value.Validator = new PropertyValidatorMinMax(0.0f, 360.0f);
            propEnum.Property.Feel = GetRegisteredFeel("editupdown");
        }

        private void legRho()
        {
            propEnum = AppendProperty(catEnum, 711, "Rho " + DefinedUnits.Distance.ToString(), currentObject, "Rho", "Distance " + DefinedUnits.Distance.ToString());
        }

        private void legCourse()
        {
            propEnum = AppendProperty(catEnum, 712, "Course Type", currentObject, "CourseType", "Magentic or True");
            propEnum = AppendProperty(catEnum, 713, "Course Deg", currentObject, "Course", "Must be between 0 & 360 degrees");
            propEnum.Property.Value.Validator = new PropertyValidatorMinMax(0.0f, 360.0f);
            propEnum.Property.Feel = GetRegisteredFeel("editupdown");
        }

        private void legLegBasis()
        {
            propEnum = AppendProperty(catEnum, 714, "Leg Basis", currentObject, "LegBasis", "Time or distance");
            propEnum.Property.Value.ResetDisplayedValues("Distance", "Time");
            propEnum = AppendProperty(catEnum, 715, "Distance " + DefinedUnits.Distance.ToString(), currentObject, "Distance", "Distance " + DefinedUnits.Distance.ToString());
            if (leg.LegBasis == LegBasis.TIME) ShowProperty(propEnum, false);
            propEnum = AppendProperty(catEnum, 716, "Time", currentObject, "Time", "Time in minutes");
            if (leg.LegBasis == LegBasis.DISTANCE) ShowProperty(propEnum, false);
        }

        private void legDistance()
        {
            propEnum = AppendProperty(catEnum, 715, "Distance " + DefinedUnits.Distance.ToString(), currentObject, "Distance", "Distance " + DefinedUnits.Distance.ToString());
        }

        private void legAlt1()
        {
            propEnum = AppendProperty(catEnum, 717, "Alt Desc", currentObject, "AltitudeDescriptor", "Describes how altitude1 and altitude2 are interpreted");
            propEnum = AppendProperty(catEnum, 718, "Alt1 " + DefinedUnits.Altitude.ToString(), currentObject, "Altitude1", "Altitude in " + DefinedUnits.Altitude.ToString());
        }

        private void legAlt2()
        {
            propEnum = AppendProperty(catEnum, 719, "Alt2 " + DefinedUnits.Altitude.ToString(), currentObject, "Altitude2", "Altitude in " + DefinedUnits.Altitude.ToString());
        }

    }
}
