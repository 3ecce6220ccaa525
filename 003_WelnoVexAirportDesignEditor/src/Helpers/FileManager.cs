using System.IO;
using WelnoVex.AirportDesignEditor.Interfaces;

namespace WelnoVex.AirportDesignEditor.Helpers
{
	/// <summary>
	/// Thin wrapper that puts System.IO.File behind IFile, so callers depend on the interface.
	/// </summary>
	public class FileManager : IFile
	{
		/// <summary>
		///     Copies the specified source.
		/// </summary>
		/// <param name="source">The source.</param>
		/// <param name="destination">The destination.</param>
		/// <param name="overWrite">if set to <c>true</c> [over write].</param>
		public void Copy(string source, string destination, bool overWrite)
		{
			// When overWrite is false, an existing destination makes File.Copy throw.
			File.Copy(source, destination, overWrite);
		}

		/// <summary>
		///     Creates the specified file name.
		/// </summary>
		/// <param name="fileName">Name of the file.</param>
		public void Create(string fileName)
		{
			// The stream returned by File.Create is disposed at once, so the handle is released
			// and the file is left empty. An existing file is truncated.
			File.Create(fileName).Dispose();
		}

		/// <summary>
		///     Deletes the specified file name.
		/// </summary>
		/// <param name="fileName">Name of the file.</param>
		public void Delete(string fileName)
		{
			File.Delete(fileName);
		}

		/// <summary>
		///     Existses the specified file name.
		/// </summary>
		/// <param name="filName">Name of the file.</param>
		/// <returns></returns>
		public bool Exists(string filName)
		{
			return File.Exists(filName);
		}

		/// <summary>
		///     Reads all bytes.
		/// </summary>
		/// <param name="fileName">Name of the file.</param>
		/// <returns></returns>
		public byte[] ReadAllBytes(string fileName)
		{
			return File.ReadAllBytes(fileName);
		}

		/// <summary>
		///     Reads all lines.
		/// </summary>
		/// <param name="fileName">Name of the file.</param>
		/// <returns></returns>
		public string[] ReadAllLines(string fileName)
		{
			return File.ReadAllLines(fileName);
		}

		/// <summary>
		///     Writes all bytes.
		/// </summary>
		/// <param name="fileName">Name of the file.</param>
		/// <param name="data">The data.</param>
		public void WriteAllBytes(string fileName, byte[] data)
		{
			// Replaces any existing file content.
			File.WriteAllBytes(fileName, data);
		}

		/// <summary>
		///     Writes all lines.
		/// </summary>
		/// <param name="fileName">Name of the file.</param>
		/// <param name="data">The data.</param>
		public void WriteAllLines(string fileName, string[] data)
		{
			// Replaces any existing file content and writes one line per array element.
			File.WriteAllLines(fileName, data);
		}
	}
}
