// Stand-in for the vendor's web services: the data folder it answers from.
using System;
using System.Data;
using System.IO;

namespace WebServices
{
	/// <summary>
	/// The data folder of the web-service stand-in: data.xml, one DataSet with the tables below,
	/// and the documents of each file version, "{version ID}.xml" (a form's XML) and
	/// "{version ID}.doc" (a form's or a user's Word document). File and version IDs are
	/// unique over both tables.
	/// </summary>
	public static class Store
	{
		public const string DataFile = "data.xml";

		public static DataSet Create()
		{
			var ds = new DataSet("Data");
			Table(ds, "Files", "ID", "FolderID");
			DataTable versions = Table(ds, "FileVersions", "ID", "FileID");
			versions.Columns.Add("Version", typeof(int));
			versions.Columns.Add("Date", typeof(DateTime));
			versions.Columns.Add("Status");
			Table(ds, "USers", "ID", "LibraryID", "Name", "Email").Columns.Add("Reviewer", typeof(bool));
			Table(ds, "Groups", "ID", "Name");
			Table(ds, "UserGroups", "UserID", "GroupID");
			Table(ds, "FileReviewers", "FileID", "UserID");
			DataTable permissions = Table(ds, "FolderPermission", "FolderID", "UserID");
			foreach (string permission in Permissions)
				permissions.Columns.Add(permission, typeof(bool));
			Table(ds, "Product", "Name", "CurrentVersion", "Description", "URLException", "URLDemo", "URLDownload",
				"URLForum", "URLHomePage", "URLRegistration", "URLFeedBack", "URLNews", "URLBuyNow");
			return ds;
		}

		public static readonly string[] Permissions = { "Read", "Write", "Delete" };

		public static DataSet Load(string folder)
		{
			DataSet ds = Create();
			string path = Path.Combine(folder, DataFile);
			if (File.Exists(path))
				ds.ReadXml(path, XmlReadMode.IgnoreSchema);
			return ds;
		}

		public static void Save(DataSet ds, string folder)
		{
			ds.AcceptChanges();
			ds.WriteXml(Path.Combine(folder, DataFile), XmlWriteMode.WriteSchema);
		}

		private static DataTable Table(DataSet ds, string name, params string[] columns)
		{
			DataTable table = ds.Tables.Add(name);
			foreach (string column in columns)
				table.Columns.Add(column);
			return table;
		}
	}
}
