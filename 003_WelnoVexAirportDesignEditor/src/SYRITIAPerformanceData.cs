/// <summary>
/// Performance figures handed to SYRITIAPerfUpdateDelegate handlers; the editor measures none.
/// </summary>
public class SYRITIAPerformanceData : System.EventArgs
{
}
