/*
 * Wraps an inherited web-service client so callers can pass plain identifiers. Each wrapper runs
 * its identifier or data arguments through Encrypt64 with the web-services key. It then forwards
 * them, together with License.EncryptedUser, to the base class's overload of the same name. The
 * constructor must run first: it fixes the proxy, the credentials and the endpoint URL for the
 * instance's lifetime. FileGet is the only wrapper that also post-processes the reply,
 * decompressing it and decoding it as text.
 */
using System.Text;
using SytaZo.SystemFramework.Properties;

namespace SytaZo.Library
{
	public class Library : Qualetra.Library.Library
	{
        public Library()
        {
            // Both the proxy and the service itself use the default credentials of the current
            // process user, so requests authenticate as that user without prompting.
            this.Proxy = System.Net.WebProxy.GetDefaultProxy();
            this.Proxy.Credentials = System.Net.CredentialCache.DefaultCredentials;
            this.Credentials = System.Net.CredentialCache.DefaultCredentials;
            // The URL is read from the Server setting only here, so changing that setting later
            // does not redirect an already constructed instance.
            this.Url = General.Default.Server + "/Library.asmx";
        }

        public string FileGet(string formid, bool curver)
        {
            // The parameter is overwritten with its encoded form, so the base overload receives
            // only the encoded id and never the raw one.
            formid = SytaZo.Encryption.Encrypt.Encrypt64(formid, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            byte[] tmp = this.FileGet(formid, curver, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
            // The reply arrives compressed, so it must be decompressed before decoding; decoding
            // the raw bytes would yield garbage text.
            tmp = SytaZo.Encryption.Compression.Decompress(tmp);

            // The content is decoded as UTF-8, which keeps accented and other non-ASCII text.
            System.Text.UTF8Encoding encoding = new System.Text.UTF8Encoding();
            return encoding.GetString(tmp);
        }

        public byte[] FileDocumentGet(string formid)
        {
            formid = SytaZo.Encryption.Encrypt.Encrypt64(formid, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            // The version flag is always passed as false here, unlike FileGet, where the caller
            // chooses it.
            return this.FileDocumentGet(formid, false, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
        }

        public int FileGetCurrVersionNumber(string formid)
        {
            formid = SytaZo.Encryption.Encrypt.Encrypt64(formid, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            return this.FileGetCurrVersionNumber(formid, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
        }

        public string FileGetFolderID(string formid)
        {
            formid = SytaZo.Encryption.Encrypt.Encrypt64(formid, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            return this.FileGetFolderID(formid, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
        }

        public System.Data.DataSet UsersGet()
        {
            // No argument is taken; the library id comes from License and is encoded like the
            // other identifiers.
            string libid = SytaZo.SystemFramework.Helper.License.License.LibraryID;
            libid = SytaZo.Encryption.Encrypt.Encrypt64(libid, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            return this.UsersGet(libid, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
        }

        public System.Data.DataSet FolderUserPermissionsGet(string folderid, string userid)
        {
            folderid = SytaZo.Encryption.Encrypt.Encrypt64(folderid, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            // Only folderid is encoded; userid is forwarded as given, whereas
            // FolderUserPermissionsUpdate encodes its userid.
            return this.FolderUserPermissionsGet(folderid, userid, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
        }

        public System.Data.DataSet FileReviewersGet(string fileid)
        {
            fileid = SytaZo.Encryption.Encrypt.Encrypt64(fileid, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            return this.FileReviewersGet(fileid, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
        }

        public void FileReviewersUpdate(string data, string fileid)
        {
            // The payload and the file id are each encoded separately with the same key before
            // both are forwarded.
            data = SytaZo.Encryption.Encrypt.Encrypt64(data, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();
            fileid = SytaZo.Encryption.Encrypt.Encrypt64(fileid, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            this.FileReviewersUpdate(data, fileid, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
        }

        public void FolderUserPermissionsUpdate(string data, string userid)
        {
            data = SytaZo.Encryption.Encrypt.Encrypt64(data, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();
            userid = SytaZo.Encryption.Encrypt.Encrypt64(userid, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            this.FolderUserPermissionsUpdate(data, userid, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
        }
	}
}
