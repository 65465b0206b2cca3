// Stand-in for the vendor's web services: the members of Library.asmx, User.asmx and
// ProductServices.asmx that the parts call, answered from the data folder and changing it.
using System;
using System.Data;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Xml;
using SytaZo.Encryption;

namespace WebServices
{
	/// <summary>
	/// Identifiers and data arrive encrypted with Keys.KeySytaZoWebServices (data is the XML of a
	/// DataSet), except the userId of FolderUserPermissionsGet, which its caller sends as it is.
	/// Byte replies are GZip-compressed.
	/// </summary>
	public class Services
	{
		private readonly string _folder;

		public Services(string folder)
		{
			_folder = folder;
		}

		/// <summary>
		/// Answers one member of a service ("library", "user" or "productservices"); arg reads a
		/// parameter as sent. Gets return their reply, updates change the data file.
		/// </summary>
		public object Call(string service, string method, Func<string, string> arg)
		{
			lock (this)
			{
				DataSet ds = Store.Load(_folder);
				Func<string, string> id = name => Plain(arg(name));
				switch (service + "." + method)
				{
					case "library.FileGet":
						return Stored(Document(ds, id("id"), XmlConvert.ToBoolean(arg("currVersion")), ".xml"));
					case "library.FileDocumentGet":
						return Stored(Document(ds, id("id"), XmlConvert.ToBoolean(arg("currVersion")), ".doc"));
					case "library.FileGetCurrVersionNumber":
					{
						object max = ds.Tables["FileVersions"].Compute("MAX(Version)", "FileID=" + Q(id("id")));
						return max is DBNull ? 0 : max;
					}
					case "library.FileGetFolderID":
					{
						DataRow file = ds.Tables["Files"].Select("ID=" + Q(id("id"))).FirstOrDefault();
						if (file == null)
							throw new ArgumentException("No file " + id("id"));
						return file["FolderID"];
					}
					case "library.FileVersionsGet":
					case "user.FileVersionsGet":
						return Reply(ds, "FileVersions", "FileID=" + Q(id("id")), "FileVersions");
					case "library.UsersGet":
						return Reply(ds, "USers", "LibraryID=" + Q(id("libraryId")), "USers", "ID", "Name", "Email");
					case "library.FolderUserPermissionsGet":
					{
						string folder = id("folderId"), user = arg("userId");
						DataSet reply = Reply(ds, "FolderPermission", "FolderID=" + Q(folder) + " AND UserID=" + Q(user), "FolderPermission");
						if (reply.Tables[0].Rows.Count == 0)
						{
							DataRow row = reply.Tables[0].Rows.Add(folder, user);
							foreach (string permission in Store.Permissions)
								row[permission] = false;
						}
						return reply;
					}
					case "library.FolderUserPermissionsUpdate":
					{
						string user = id("userId");
						foreach (DataRow row in Sent(arg("data"), "FolderPermission").Rows)
							Put(ds.Tables["FolderPermission"], row, "FolderID=" + Q(row["FolderID"]) + " AND UserID=" + Q(user), "UserID", user);
						break;
					}
					case "library.FileReviewersGet":
					{
						DataSet reply = Reply(ds, "FileReviewers", "FileID=" + Q(id("fileId")), "FileReviewers");
						DataTable reviewers = reply.Tables[0];
						reviewers.Columns.Add("Name");
						reviewers.Columns.Add("Email");
						foreach (DataRow row in reviewers.Rows)
							foreach (DataRow user in ds.Tables["USers"].Select("ID=" + Q(row["UserID"])))
							{
								row["Name"] = user["Name"];
								row["Email"] = user["Email"];
							}
						return reply;
					}
					case "library.FileReviewersUpdate":
					{
						string file = id("fileId");
						Remove(ds.Tables["FileReviewers"], "FileID=" + Q(file));
						foreach (DataRow row in Sent(arg("data"), "FileReviewers").Rows)
							ds.Tables["FileReviewers"].Rows.Add(file, row["UserID"]);
						break;
					}
					case "user.FileGet":
						return Stored(Document(ds, id("id"), false, ".doc"));
					case "user.FileGetPDF":
					{
						var document = new Aspose.Words.Document(Document(ds, id("id"), false, ".doc"));
						if (XmlConvert.ToBoolean(arg("draft")))
							document.Watermark.SetText("Draft");
						string pdf = Path.GetTempFileName();
						document.Save(pdf, Aspose.Words.SaveFormat.Pdf);
						byte[] bytes = File.ReadAllBytes(pdf);
						File.Delete(pdf);
						return Zip(bytes);
					}
					case "user.FileGetStatus":
						return Version(ds, id("id"), false)["Status"];
					case "user.UserGet":
						return Reply(ds, "USers", "ID=" + Q(id("userId")), "USer");
					case "user.UserGroupsGet":
					{
						string user = id("userId");
						var groups = new DataTable("UserGroups");
						groups.Columns.Add("UserID");
						groups.Columns.Add("GroupID");
						groups.Columns.Add("Name");
						groups.Columns.Add("Member", typeof(bool));
						foreach (DataRow group in ds.Tables["Groups"].Rows)
							groups.Rows.Add(user, group["ID"], group["Name"],
								ds.Tables["UserGroups"].Select("UserID=" + Q(user) + " AND GroupID=" + Q(group["ID"])).Length > 0);
						var reply = new DataSet();
						reply.Tables.Add(groups);
						return reply;
					}
					case "user.UserDelete":
					{
						string user = id("userId");
						Remove(ds.Tables["USers"], "ID=" + Q(user));
						foreach (string table in new[] { "UserGroups", "FileReviewers", "FolderPermission" })
							Remove(ds.Tables[table], "UserID=" + Q(user));
						break;
					}
					case "user.UserUpdate":
						foreach (DataRow row in Sent(arg("data"), "USer").Rows)
							Put(ds.Tables["USers"], row, "ID=" + Q(row["ID"]));
						break;
					case "user.UserGroupsUpdate":
					{
						string user = id("userId");
						Remove(ds.Tables["UserGroups"], "UserID=" + Q(user));
						foreach (DataRow row in Sent(arg("data"), "UserGroups").Rows)
							if (Equals(row["Member"], "true"))
								ds.Tables["UserGroups"].Rows.Add(user, row["GroupID"]);
						break;
					}
					case "user.UserGetReviewers":
						return Reply(ds, "USers", "LibraryID=" + Q(id("libraryId")) + " AND Reviewer=true", "Reviewers", "ID", "Name", "Email");
					case "productservices.Product":
						return Reply(ds, "Product", "Name=" + Q(arg("name")), "Product");
					default:
						throw new NotSupportedException(service + ".asmx has no member " + method);
				}
				Store.Save(ds, _folder);
				return null;
			}
		}

		/// <summary>
		/// The version an id names: with current, the newest version of the file of that ID, else
		/// the version of that ID; either falls back on the other.
		/// </summary>
		private static DataRow Version(DataSet ds, string id, bool current)
		{
			DataTable versions = ds.Tables["FileVersions"];
			DataRow[] newest = versions.Select("FileID=" + Q(id), "Version DESC");
			DataRow[] named = versions.Select("ID=" + Q(id));
			DataRow version = (current ? newest.Concat(named) : named.Concat(newest)).FirstOrDefault();
			if (version == null)
				throw new ArgumentException("No file or version " + id);
			return version;
		}

		private string Document(DataSet ds, string id, bool current, string extension)
		{
			return Path.Combine(_folder, Version(ds, id, current)["ID"] + extension);
		}

		private static DataSet Reply(DataSet ds, string table, string filter, string name, params string[] columns)
		{
			var view = new DataView(ds.Tables[table], filter, "", DataViewRowState.CurrentRows);
			var reply = new DataSet();
			reply.Tables.Add(columns.Length == 0 ? view.ToTable(name) : view.ToTable(name, false, columns));
			return reply;
		}

		/// <summary>
		/// The rows of a table in sent data; none when the DataSet had no rows of it.
		/// </summary>
		private static DataTable Sent(string data, string table)
		{
			var ds = new DataSet();
			ds.ReadXml(new StringReader(Plain(data)));
			return ds.Tables.Contains(table) ? ds.Tables[table] : new DataTable();
		}

		/// <summary>
		/// Copies the sent row's values into the row the filter finds, or into a new row, then
		/// sets the given column and value pairs.
		/// </summary>
		private static void Put(DataTable table, DataRow sent, string filter, params string[] set)
		{
			DataRow row = table.Select(filter).FirstOrDefault();
			if (row == null)
				table.Rows.Add(row = table.NewRow());
			foreach (DataColumn column in sent.Table.Columns)
				if (table.Columns.Contains(column.ColumnName) && !(sent[column] is DBNull))
					row[column.ColumnName] = sent[column];
			for (int i = 0; i < set.Length; i += 2)
				row[set[i]] = set[i + 1];
		}

		private static void Remove(DataTable table, string filter)
		{
			foreach (DataRow row in table.Select(filter))
				row.Delete();
		}

		private static string Q(object value)
		{
			return "'" + Convert.ToString(value).Replace("'", "''") + "'";
		}

		private static string Plain(string encrypted)
		{
			return Decrypt.DecryptBase64(encrypted, Keys.KeySytaZoWebServices);
		}

		/// <summary>
		/// A file of the data folder as it is stored, compressed; null when the version has none.
		/// </summary>
		private static byte[] Stored(string path)
		{
			return File.Exists(path) ? Zip(File.ReadAllBytes(path)) : null;
		}

		private static byte[] Zip(byte[] data)
		{
			var output = new MemoryStream();
			using (var gzip = new GZipStream(output, CompressionMode.Compress))
				gzip.Write(data, 0, data.Length);
			return output.ToArray();
		}
	}
}
