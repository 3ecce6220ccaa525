// Stand-in for the SystemWrapper library's Path and Directory wrappers: the types G.cs holds its
// PathManager and DirectoryManager in; no member of them is called yet.
namespace SystemWrapper.IO
{
    public interface IPathWrap { }

    public class PathWrap : IPathWrap { }

    public interface IDirectoryWrap { }

    public class DirectoryWrap : IDirectoryWrap { }
}
