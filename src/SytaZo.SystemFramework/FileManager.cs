using System;
using System.IO;

namespace SytaZo.SystemFramework
{
	/// <summary>
	/// Names for the files the program writes.
	/// </summary>
	public sealed class FileManager
	{
		/// <summary>
		/// A new unique path in the temporary folder that ends in extension (".pdf", ".doc"). No
		/// file is created.
		/// </summary>
		public static string getTempSaveName( string extension )
		{
			return Path.Combine( Path.GetTempPath( ), Guid.NewGuid( ).ToString( "N" ) + extension );
		}
	}
}
