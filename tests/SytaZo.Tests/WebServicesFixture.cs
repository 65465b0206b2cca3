using System;
using System.Data;
using System.IO;
using WebServices;

namespace SytaZo.Tests
{
    /// <summary>
    /// The web-service stand-in (stubs/WebServices) answering at the settings' default address
    /// from a data folder of its own while the fixture lives; Dispose stops it and removes the
    /// folder. One at a time: as a class fixture or in a using block. The Add methods change the
    /// data file whenever they are called; Data reads it back, e.g. after an update call.
    /// </summary>
    public sealed class WebServicesFixture : IDisposable
    {
        public readonly string Folder = Path.Combine(Path.GetTempPath(), "SytaZo.WebServices." + Guid.NewGuid().ToString("N"));
        private readonly Server _server;

        public WebServicesFixture()
        {
            Directory.CreateDirectory(Folder);
            _server = new Server(Folder);
            _server.Start();
        }

        public DataSet Data
        {
            get { return Store.Load(Folder); }
        }

        /// <summary>
        /// Adds a row to a table of the data file, its values in the order of Store.Create's
        /// columns, e.g. Add("USers", "u1", "lib1", "Ann", "ann@example.org", true).
        /// </summary>
        public void Add(string table, params object[] values)
        {
            DataSet ds = Store.Load(Folder);
            ds.Tables[table].Rows.Add(values);
            Store.Save(ds, Folder);
        }

        /// <summary>
        /// A version of a form file: its XML, by default one table whose Version column holds the
        /// version, and its Word document when one is given.
        /// </summary>
        public void AddForm(string fileId, string versionId, int version, string xml = null, byte[] document = null, string folderId = "")
        {
            AddVersion(fileId, versionId, version, "Final", folderId);
            System.IO.File.WriteAllText(Path.Combine(Folder, versionId + ".xml"), xml ?? "<Form><Info><Version>" + version + "</Version></Info></Form>");
            if (document != null)
                System.IO.File.WriteAllBytes(Path.Combine(Folder, versionId + ".doc"), document);
        }

        /// <summary>
        /// A version of a user document with its status, "Review", "Reviewed" or "Final", and its
        /// document unless that is null. Any document LibreOffice reads will do, e.g. the bytes of
        /// "{\rtf1 Some text}".
        /// </summary>
        public void AddUserDocument(string fileId, string versionId, int version, string status, byte[] document, string folderId = "")
        {
            AddVersion(fileId, versionId, version, status, folderId);
            if (document != null)
                System.IO.File.WriteAllBytes(Path.Combine(Folder, versionId + ".doc"), document);
        }

        private void AddVersion(string fileId, string versionId, int version, string status, string folderId)
        {
            DataSet ds = Store.Load(Folder);
            if (ds.Tables["Files"].Select("ID='" + fileId + "'").Length == 0)
                ds.Tables["Files"].Rows.Add(fileId, folderId);
            ds.Tables["FileVersions"].Rows.Add(versionId, fileId, version, DateTime.Now, status);
            Store.Save(ds, Folder);
        }

        public void Dispose()
        {
            _server.Dispose();
            Directory.Delete(Folder, true);
        }
    }
}
