namespace WelnoVex.General
{
    // flags for exception message building
    public enum MyExceptionFlags { Simple = 1, LineNumber = 2, Full = 3};
}
