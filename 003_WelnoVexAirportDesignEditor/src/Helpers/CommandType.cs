namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>How a command is given: a key, a menu entry or a button.</summary>
    public enum CommandType { None, Key, Menu, Button }
}
