namespace WelnoVex.AirportDesignEditor.Interfaces
{
    /// <summary>The file operations that FileManager puts behind an interface.</summary>
    public interface IFile
    {
        void Copy(string source, string destination, bool overWrite);
        void Create(string fileName);
        void Delete(string fileName);
        bool Exists(string filName);
        byte[] ReadAllBytes(string fileName);
        string[] ReadAllLines(string fileName);
        void WriteAllBytes(string fileName, byte[] data);
        void WriteAllLines(string fileName, string[] data);
    }

    /// <summary>The folder operations that DirectoryManager puts behind an interface.</summary>
    public interface IDirectory
    {
    }
}
