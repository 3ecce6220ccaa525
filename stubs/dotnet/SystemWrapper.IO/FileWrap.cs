// Stand-in for the SystemWrapper library's System.IO wrappers: IFileWrap and FileWrap hand each
// call on to System.IO.File, so that callers depend on an interface a test can replace.
using System.IO;

namespace SystemWrapper.IO
{
    public interface IFileWrap
    {
        bool Exists(string path);
        void Copy(string sourceFileName, string destFileName, bool overwrite);
        string[] ReadAllLines(string path);
        void WriteAllLines(string path, string[] contents);
    }

    public class FileWrap : IFileWrap
    {
        public bool Exists(string path) { return File.Exists(path); }
        public void Copy(string sourceFileName, string destFileName, bool overwrite) { File.Copy(sourceFileName, destFileName, overwrite); }
        public string[] ReadAllLines(string path) { return File.ReadAllLines(path); }
        public void WriteAllLines(string path, string[] contents) { File.WriteAllLines(path, contents); }
    }
}
