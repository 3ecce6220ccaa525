/// <summary>
/// Handler signature for receiving a SYRITIAPerformanceData update.
/// </summary>
public delegate void SYRITIAPerfUpdateDelegate(SYRITIAPerformanceData e);
