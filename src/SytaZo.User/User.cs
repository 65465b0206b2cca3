/*
 * Each method encrypts its string arguments with Encrypt64 under the web services key and sends
 * the text form of the result. It then calls the inherited overload of the same name, which takes
 * License.EncryptedUser as an extra last argument. The two file methods also decompress the bytes
 * they get back. The constructor sets the proxy, the credentials and the Url from the settings, so
 * each new instance is ready to call.
 */
using SytaZo.User.Properties;

namespace SytaZo.User
{
	/// <summary>
	/// Wraps the base service client so callers pass plain identifiers; each wrapper encrypts its
	/// identifiers and data and appends the licensed user before calling the base overload.
	/// </summary>
	public class User : Qualetra.User.User
	{
        /// <summary>
        /// The system default proxy is used, and the process's default credentials go both to that
        /// proxy and to the service itself.
        /// </summary>
        public User()
        {
            this.Proxy = System.Net.WebProxy.GetDefaultProxy();
            this.Proxy.Credentials = System.Net.CredentialCache.DefaultCredentials;
            this.Credentials = System.Net.CredentialCache.DefaultCredentials;
            // The address is read from the settings each time an instance is built, so a changed
            // setting takes effect with the next new instance.
            this.Url = Settings.Default.SytaZo_User_Zume_User_User;
        }

        public byte[] FileGet(string id)
        {
            // Only the encrypted text goes out; the plain identifier never reaches the service.
            id = SytaZo.Encryption.Encrypt.Encrypt64(id, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            byte[] ret = this.FileGet(id, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);

            // The service returns the file compressed, and Decompress restores the original bytes
            // before they are handed back.
            return SytaZo.Encryption.Compression.Decompress(ret);
        }

        public byte[] FileGetPDF(string id, bool draft)
        {
            id = SytaZo.Encryption.Encrypt.Encrypt64(id, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            // The draft flag is passed through unencrypted; only the identifier is encrypted.
            byte[] ret = this.FileGetPDF(id, draft, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);

            return SytaZo.Encryption.Compression.Decompress(ret);
        }

        public string FileGetStatus(string id)
        {
            id = SytaZo.Encryption.Encrypt.Encrypt64(id, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            return this.FileGetStatus(id, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
        }

        public System.Data.DataSet UserGet(string userid)
        {
            userid = SytaZo.Encryption.Encrypt.Encrypt64(userid, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            return this.UserGet(userid, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
        }

        public System.Data.DataSet UserGroupsGet(string userid)
        {
            userid = SytaZo.Encryption.Encrypt.Encrypt64(userid, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            return this.UserGroupsGet(userid, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
        }

        public void UserDelete(string userid)
        {
            userid = SytaZo.Encryption.Encrypt.Encrypt64(userid, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            this.UserDelete(userid, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
        }

        public void UserUpdate(string data)
        {
            // The whole string is encrypted as one value; the user control passes its data set's
            // XML here.
            data = SytaZo.Encryption.Encrypt.Encrypt64(data, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            this.UserUpdate(data, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
        }

        public void UserGroupsUpdate(string data, string userid)
        {
            data = SytaZo.Encryption.Encrypt.Encrypt64(data, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();
            // Both arguments are encrypted separately, each with the same key.
            userid = SytaZo.Encryption.Encrypt.Encrypt64(userid, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();

            this.UserGroupsUpdate(data, userid, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
        }
	}
}
