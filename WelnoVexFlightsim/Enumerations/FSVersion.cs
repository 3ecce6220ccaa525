namespace WelnoVex.Flightsim.Enumerations
{
    /// <summary>
    /// The simulator the editor targets. Each name is also the name of the version's folder
    /// (FSEnvironment.VersionFolder) and the version string handed to the ground-poly compiler,
    /// which reads FS9, FSX and P32 (Prepar3D v1, built like FSX) and any other P3x as Prepar3D.
    /// P32 to P37 are Prepar3D v1 to v6, matching the P32..P35 settings keys.
    /// </summary>
    public enum FSVersion
    {
        FS9, FSX, P32, P33, P34, P35, P36, P37, FS98, FS2002, FSXSE, ESP, MSFS
    }
}
