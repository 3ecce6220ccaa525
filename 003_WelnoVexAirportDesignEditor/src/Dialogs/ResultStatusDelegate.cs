namespace WelnoVex.AirportDesignEditor.Dialogs
{
	/// <summary>A dialog's outcome: whether it went ahead, and whether it changed settings.</summary>
	public delegate void ResultStatusDelegate(bool result, bool settingsChanged);
}
