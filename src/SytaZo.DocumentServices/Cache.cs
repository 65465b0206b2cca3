/*
 * Fetches forms as XML DataSets and documents as byte arrays from web services under the
 * configured server address, and keeps encrypted local copies in a Cache folder next to the
 * executable. FormGet reuses its cached .xml copy only when CurrVersion is true and the copy's
 * Version matches the number the server reports. Otherwise it downloads, decompresses, saves and
 * parses a fresh copy. FormDocumentGet reads the .dat cache only when asked for a non-current
 * version, while UserDocumentGet always tries the cache first. Every download encrypts the id with
 * the same key that encrypts the cache files.
 */
using System;
using System.IO;
using System.Net;
using System.Data;
using System.Windows.Forms;
using Decrypt = SytaZo.Encryption.Decrypt;
using Encrypt = SytaZo.Encryption.Encrypt;
using Keys = SytaZo.Encryption.Keys;
using Properties = SytaZo.SystemFramework.Properties;

namespace SytaZo.DocumentServices
{
	public static class Cache
	{
		/// <summary>
		/// Shared by every FormGet call. When false, even a matching cached form is skipped and the
		/// server is asked with currver false.
		/// </summary>
		private static bool _CurrVersion = true;
		/// <summary>
		/// Recomputed on each access, for example C:\App\App.exe gives C:\App\Cache.
		/// </summary>
		private static string CacheDirectory
		{
			get
			{
				return System.IO.Path.GetDirectoryName(Application.ExecutablePath) + "\\Cache";
			}
		}

		public static bool CurrVersion
		{
			get { return _CurrVersion; }
			set { _CurrVersion = value; }
		}

		public static DataSet FormGet(string id)
		{
			DataSet ds = CacheGetForm(id);

			// isFormCurrent runs only when a cached copy exists, and it still makes one server
			// call to get the current version number.
			if (ds != null && isFormCurrent(id, ds) && CurrVersion == true)
				return ds;

			Qualetra.Library.Library lib = new Qualetra.Library.Library();
			//Gets webproxy for the users browser
			lib.Proxy = WebProxy.GetDefaultProxy();
			lib.Proxy.Credentials = CredentialCache.DefaultCredentials;
			//Pass through the users current credentials.
			lib.Credentials = CredentialCache.DefaultCredentials;
			lib.Url = Properties.General.Default.Server + "/Library.asmx";
			string encryptedid = Encrypt.Encrypt64(id, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();
			byte[] dataString = lib.FileGet(encryptedid, CurrVersion, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
			// The reply is compressed, so it must be decompressed before the UTF-8 decoding below.
			dataString = SytaZo.Encryption.Compression.Decompress(dataString);
			// The form XML is decoded as UTF-8, which keeps accented and other non-ASCII text.
			System.Text.UTF8Encoding encoding = new System.Text.UTF8Encoding();
			string sData = encoding.GetString(dataString);
			// The XML text is cached before parsing, so CacheGetForm can later decrypt it and read
			// it back the same way.
			CacheSaveForm(sData, id);
			TextReader tr = new StringReader(sData);
			ds = new DataSet();
			ds.ReadXml(tr, XmlReadMode.Auto);
			return ds;
		}

		public static byte[] FormDocumentGet(string id, bool currver)
		{
			byte[] newdata = null;
			// A request for the current version always goes to the server, but the result still
			// replaces the cached .dat file.
			if (currver == false)
				newdata = CacheGetDocument(id);
			if (newdata == null)
			{
				Qualetra.Library.Library lib = new Qualetra.Library.Library();
				//Gets webproxy for the users browser
				lib.Proxy = WebProxy.GetDefaultProxy();
				lib.Proxy.Credentials = CredentialCache.DefaultCredentials;
				//Pass through the users current credentials.
				lib.Credentials = CredentialCache.DefaultCredentials;
				lib.Url = SytaZo.SystemFramework.Properties.General.Default.Server + "/Library.asmx";
				string encryptedid = Encrypt.Encrypt64(id, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();
				newdata = lib.FileDocumentGet(encryptedid, currver, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);

				// A null reply is returned as null and leaves the cache untouched.
				if (newdata != null)
				{
					newdata = SytaZo.Encryption.Compression.Decompress(newdata);
					CacheSaveDocument(newdata, id);
				}
			}
			return newdata;
		}

		public static byte[] UserDocumentGet(string id)
		{
			// Once a .dat file exists for this id, the server is not contacted again. It shares
			// the id.dat name with FormDocumentGet, so the same id in both methods uses one file.
			byte[] newdata = CacheGetDocument(id);
			if (newdata == null)
			{
				Qualetra.User.User lib = new Qualetra.User.User();

				//Gets webproxy for the users browser
				lib.Proxy = WebProxy.GetDefaultProxy();
				lib.Proxy.Credentials = CredentialCache.DefaultCredentials;
				//Pass through the users current credentials.
				lib.Credentials = CredentialCache.DefaultCredentials;
				lib.Url = SytaZo.SystemFramework.Properties.General.Default.Server + "/User.asmx";
				string encryptedid = Encrypt.Encrypt64(id, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();
				newdata = lib.FileGet(encryptedid, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);

				if (newdata != null)
				{
					newdata = SytaZo.Encryption.Compression.Decompress(newdata);
					CacheSaveDocument(newdata, id);
				}
			}
			return newdata;
		}

		private static DataSet CacheGetForm(string ID)
		{
			DataSet ds = null;
			try
			{
				if (!(Directory.Exists(CacheDirectory)))
				{
					Directory.CreateDirectory(CacheDirectory);
				}

				// The exact file name is used as the pattern, so the loop runs zero or one time
				// and ds stays null when no file exists.
				string[] fl = Directory.GetFiles(CacheDirectory, ID + ".xml");
				foreach (string f in fl)
				{
					ds = new DataSet();

					StreamReader s = new StreamReader(CacheDirectory + "\\" + ID + ".xml");
					string inp = s.ReadToEnd();
					s.Close();

					// The file holds the Base64 text written by CacheSaveForm, and decrypting it
					// yields the form XML.
					inp = Decrypt.DecryptBase64(inp, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();
					TextReader tr = new StringReader(inp);
					ds.ReadXml(tr, XmlReadMode.Auto);
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return ds;
		}

		private static byte[] CacheGetDocument(string ID)
		{
			byte[] newdata = null;
			try
			{
				if (!(Directory.Exists(CacheDirectory)))
				{
					Directory.CreateDirectory(CacheDirectory);
				}

				string[] fl = Directory.GetFiles(CacheDirectory, ID + ".dat");
				foreach (string f in fl)
				{
					// Gives null if the file vanished between GetFiles and this read.
					newdata = ReadFile(CacheDirectory + "\\" + ID + ".dat");
					newdata = SytaZo.Encryption.Decrypt.Decrypt(newdata, SytaZo.Encryption.Keys.KeySytaZoWebServices);
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return newdata;
		}

		private static byte[] ReadFile(string sPath)
		{
			byte[] data = null;

			//Initialize byte array with a null value initially.

			//Use FileInfo object to get file size.
			if (!(File.Exists(sPath)))
				return data;
			FileInfo fInfo = new FileInfo(sPath);
			long numBytes = fInfo.Length;

			//Open FileStream to read file
			FileStream fStream = new FileStream(sPath, FileMode.Open, FileAccess.Read);

			//Use BinaryReader to read file stream into byte array.
			BinaryReader br = new BinaryReader(fStream);

			//When you use BinaryReader, you need to supply number of bytes to read from file.
			//In this case we want to read entire file. So supplying total number of bytes.
			data = br.ReadBytes((int)numBytes);
			br.Close();

			return data;
		}

		/// <summary>
		/// v stays 0 when the DataSet has no tables or rows, so such a copy counts as current only
		/// if the server reports 0. For example, cached Version 3 against server 4 returns false
		/// and FormGet downloads again. A missing Version column or a value outside the Int16 range
		/// raises an exception for FormGet's caller.
		/// </summary>
		private static bool isFormCurrent(string id, DataSet ds)
		{
			bool returnVal = false;
			try
			{
				int v = 0;
				int currversion = FormGetCurrVersionNumber(id);
				if (ds.Tables.Count > 0)
				{
					if (ds.Tables[0].Rows.Count > 0)
					{
						v = Convert.ToInt16(ds.Tables[0].Rows[0]["Version"]);
					}
				}

				if (v == currversion) returnVal = true;
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return returnVal;
		}

		private static int FormGetCurrVersionNumber(string id)
		{
			Qualetra.Library.Library lib = new Qualetra.Library.Library();

			//Gets webproxy for the users browser
			lib.Proxy = WebProxy.GetDefaultProxy();
			lib.Proxy.Credentials = CredentialCache.DefaultCredentials;
			//Pass through the users current credentials.
			lib.Credentials = CredentialCache.DefaultCredentials;
			lib.Url = Properties.General.Default.Server + "/Library.asmx";
			// The encrypted id must be produced the same way as in FormGet for the server to match
			// it.
			id = Encrypt.Encrypt64(id, Keys.KeySytaZoWebServices).ToString();

			return lib.FileGetCurrVersionNumber(id, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
		}

		private static void CacheSaveForm(string data, string id)
		{
			if (!(Directory.Exists(CacheDirectory)))
			{
				Directory.CreateDirectory(CacheDirectory);
			}

			// StreamWriter replaces any existing file, so each download overwrites the previous
			// copy.
			TextWriter tw = new StreamWriter(CacheDirectory + "\\" + id + ".xml");
			data = Encrypt.Encrypt64(data, Keys.KeySytaZoWebServices).ToString();
			tw.WriteLine(data);
			tw.Close();
		}

		private static void CacheSaveDocument(byte[] data, string id)
		{
			if (!(Directory.Exists(CacheDirectory)))
			{
				Directory.CreateDirectory(CacheDirectory);
			}

			// FileMode.Create truncates an existing file, so a shorter new document leaves no old
			// bytes behind.
			FileStream fs = new FileStream(CacheDirectory + "\\" + id + ".dat", FileMode.Create);
			data = SytaZo.Encryption.Encrypt.Encrypt(data, SytaZo.Encryption.Keys.KeySytaZoWebServices);
			fs.Write(data, 0, data.Length);
			fs.Close();
		}
    }
}
