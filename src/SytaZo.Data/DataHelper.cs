/*
 * Opens a Jet OLE DB connection to a data file beside the running executable, building and opening
 * a new connection on every read of AccessConnection.
 */
using System;
using System.Data;
using System.Data.OleDb;
using SytaZo.SystemFramework;
using SytaZo.SystemFramework.Properties;

namespace SytaZo.Data
{
	public sealed class DataHelper
	{
        private static OleDbConnection m_AccessConnection;
        
        public static OleDbConnection AccessConnection
		{
			get
			{
				OleDbConnection l_Conn = new OleDbConnection();
				string l_Filepath = "";

				System.IO.DirectoryInfo l_Dir = new System.IO.DirectoryInfo(System.Windows.Forms.Application.ExecutablePath).Parent;
				string l_AssemblyFilePath = l_Dir.FullName;
				// The setting is appended with no separator added, so DataFile must begin with a
				// directory separator.
				if (System.IO.File.Exists(l_AssemblyFilePath + General.Default.DataFile))
				{
					l_Filepath = l_AssemblyFilePath + General.Default.DataFile;
				}
				else
				{
					Exception l_Ex = new Exception(General.Default.DataFile + " not found.");
					ExceptionHandler.HandleException(l_Ex, false);
					// When the file is missing, callers get null instead of an exception, after
					// the error has been reported.
					return null;
				}

				l_Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" + "Data Source=" + l_Filepath;
				// Each read overwrites this field with the newest connection.
				m_AccessConnection = l_Conn;
				if (l_Conn.State == ConnectionState.Closed) l_Conn.Open();
				return l_Conn;
			}
		}

		public static void Dispose()
		{
			//Do nothing
		}
	}
}
