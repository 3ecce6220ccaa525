namespace WelnoVex.Flightsim.Enumerations
{
    // The kinds and settings of an airport's own records (runways, taxiways, parking, aprons...).

    public enum RunwaySurface
    {
        Unknown, Asphalt, Bituminus, Brick, Cement, Clay, Concrete, Coral, Dirt, Grass, Gravel, Ice,
        Macadam, OilTreated, Planks, Sand, Shale, Snow, SteelMats, Tarmac, Water
    }

    /// <summary>The runway's number at one end: RWY01..RWY36 are worth their number, the compass names follow.</summary>
    public enum RunwayNumber
    {
        None, RWY01, RWY02, RWY03, RWY04, RWY05, RWY06, RWY07, RWY08, RWY09, RWY10, RWY11, RWY12,
        RWY13, RWY14, RWY15, RWY16, RWY17, RWY18, RWY19, RWY20, RWY21, RWY22, RWY23, RWY24, RWY25,
        RWY26, RWY27, RWY28, RWY29, RWY30, RWY31, RWY32, RWY33, RWY34, RWY35, RWY36,
        North, NorthEast, East, SouthEast, South, SouthWest, West, NorthWest
    }

    public enum RunwayDesignator { None, Left, Right, Center, Water, A, B, DASH }

    public enum RunwayEnd { Primary, Secondary }

    public enum RunwayExtensionType { Overrun, Blastpad, Stabilized }

    /// <summary>Runway edge and centre lights, and the size of a drawn ground light.</summary>
    public enum RunwayLightType { None, Low, Medium, High, Small, Regular, Huge, Xhuge, MIRL, Electrical }

    public enum ApproachLightType
    {
        NoApproachAssistance, Alsf1, Alsf2, Calvert1, Calvert2, Mals, Malsf, Malsr, Odals, Rail, Sals,
        Salsf, Ssalf, Ssalr, Ssals
    }

    public enum VasiType
    {
        None, Ball, One_Bar_Approach_Slope_Indicator, PAPI_2, PAPI_4, PVASI, TVASI, Tricolor,
        VASI_2_1, VASI_2_2, VASI_2_3, VASI_3_1, VASI_3_2, VASI_3_3, Vasi_2_Bar_2PAPI, Vasi_2_Bar_4PAPI,
        Vasi_3_Bar_2PAPI, Vasi_3_Bar_4PAPI, Vasi_4_Bar_2PAPI, Vasi_4_Bar_4PAPI, Vasi_6_Bar_2PAPI,
        Vasi_6_Bar_4PAPI, Vasi_Pulsating, Vasi_Pulsating_2, Vasi_Tricolored, Vasi_Tricolored_2
    }

    /// <summary>Where a VASI stands: left or right of the primary end, or of the opposite (secondary) end.</summary>
    public enum VasiLocation { Left, Right, OppsiteLeft, OppsiteRight }

    /// <summary>Whether a runway end is used: closed ends are drawn with closed markings.</summary>
    public enum YesNo { NO, YES, CLOSED, YesClosed, YesClosedMarked }

    public enum StartType { RUNWAY, WATER, HELPER }

    /// <summary>The side of a runway end on which its traffic pattern turns.</summary>
    public enum TrafficPattern { Left, Right }

    public enum HelipadType { Unknown, Normal, Mono, Simple, ClosedOffshore }

    public enum TaxiPathType { None, Taxi, Runway, Parking, Path, Closed, Vehicle, Taxilane, Stand, StandWithArm, GRASS, TATITAXI }

    /// <summary>The remembered link settings that path types share (Taxi/Closed, Parking/Path, Runway, Vehicle).</summary>
    public enum LinkType { TC, AP, R, V }

    /// <summary>A taxi path's edge or centre line marking.</summary>
    public enum TaxiPathLine { None, White, Yellow, NoCenter, SolidSolidCenter, BrokenSolidCenter, BrokenBrokenCenter }

    public enum TaxiwayPointType { Normal, HoldShort, ILS, HdShrtNotDrwn, ILSNotDrawn, Runway }

    public enum ForwardReverse { Forward, Reverse }

    public enum PathFlattenType { Flatten, None }

    public enum PathSurfaceQueryType { Strict, None }

    /// <summary>
    /// Parking kinds. Gate kinds contain "GATE", as the parking numbering looks for; the negative
    /// values are the kinds that only FSX and later know.
    /// </summary>
    public enum ParkingType
    {
        VehicleTruck = -4, FuelTruck = -3, Gate_Ramp = -2, VDP_Gate = -1,
        None = 0, Ramp_GA, Ramp_GA_Small, Ramp_GA_Medium, Ramp_GA_Large, Ramp_Cargo, Ramp_Mil_Cargo,
        Ramp_Mil_Combat, GATE_Small, GATE_Medium, GATE_Heavy, Dock_GA
    }

    public enum ParkingName
    {
        None, Parking, N_Parking, NE_Parking, E_Parking, SE_Parking, S_Parking, SW_Parking, W_Parking,
        NW_Parking, Gate, Dock, Gate_A, Gate_B, Gate_C, Gate_D, Gate_E, Gate_F, Gate_G, Gate_H, Gate_I,
        Gate_J, Gate_K, Gate_L, Gate_M, Gate_N, Gate_O, Gate_P, Gate_Q, Gate_R, Gate_S, Gate_T, Gate_U,
        Gate_V, Gate_W, Gate_X, Gate_Y, Gate_Z
    }

    public enum PushbackType { None, Left, Right, Both }

    public enum TaxiSignSize { Y1, Y2, Y3, Y4, Y5 }

    public enum TaxiSignJustification { LEFT, RIGHT }

    /// <summary>How a taxi sign's label parsed: Ok, Empty, a bad first code or a character without a symbol.</summary>
    public enum TaxiSignParseStatus { Ok, Empty, InitialCodeError, BadChar }
}
