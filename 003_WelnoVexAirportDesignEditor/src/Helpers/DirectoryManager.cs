using WelnoVex.AirportDesignEditor.Interfaces;
namespace WelnoVex.AirportDesignEditor.Helpers
{
	/// <summary>
	/// Implements IDirectory with no members beyond the constructor.
	/// </summary>
	public class DirectoryManager : IDirectory
	{
		/// <summary>
		///     Initializes a new instance of the <see cref="DirectoryManager" /> class.
		/// </summary>
		public DirectoryManager() {}
	}
}
