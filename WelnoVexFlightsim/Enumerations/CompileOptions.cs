namespace WelnoVex.Flightsim.Enumerations
{
    /// <summary>Where the compiled BGL goes.</summary>
    public enum CompileLocation { WithProjectFile, AddonSceneryFolder, ToCustomFolder }

    /// <summary>Whether and where the compiler's XML is kept after a compile.</summary>
    public enum SaveXml { No, WithProjectFile, WithBglFile, ToCustomFolder }
}
