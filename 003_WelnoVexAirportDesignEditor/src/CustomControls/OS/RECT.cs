namespace CustomControls.OS
{
  /// <summary>The Windows API rectangle: edges in pixels.</summary>
  public struct RECT
  {
    public int left;
    public int top;
    public int right;
    public int bottom;
  }
}
