/*
 * Keeps an encrypted local cache of form XML and document bytes in a Cache folder next to the
 * executable, filling it from the Library and User services on a miss. A form lookup parses the
 * cached XML, compares the Version in its first table with the server's current version number,
 * and downloads the form again and overwrites the file when they differ or no file exists. A
 * document lookup only checks whether its file exists, so a cached document is returned without
 * any version check. Every cache write encrypts with one key and every read decrypts with that
 * same key. CurrVersion is shared static state sent with each form download.
 */
namespace SytaZo.File
{

	using System;
	using System.IO;
	using Directory = System.IO.Directory;
	using File = System.IO.File;
	using DataSet = System.Data.DataSet;
	using XmlReadMode = System.Data.XmlReadMode;
	using Application = System.Windows.Forms.Application;

	using SytaZo.Encryption;
	using SytaZo.SystemFramework;
	using SytaZo.Assembly;

	/// <summary>
	/// Summary description for Cache.
	/// </summary>
	public static class Cache
	{

		#region fields

		/// <summary>
		/// Default true; it is static, so setting it changes every later form download in the
		/// process.
		/// </summary>
		private static bool _CurrVersion = true;

		#endregion fields

		#region properties
		private static string CacheDirectory
		{
			get
			{
				// The path is built by joining with a backslash, so an executable at C:\App\x.exe
				// gives C:\App\Cache; every cache read and write goes through this path.
				return Path.GetDirectoryName(Application.ExecutablePath) + @"\Cache";
			}
		}

		public static bool CurrVersion
		{
			get
			{
				return _CurrVersion;
			}
			set
			{
				_CurrVersion = value;
			}
		}
		#endregion properties
		
		#region methods

		/// <summary>
		/// On a miss or a stale version, the downloaded string itself is parsed into a new DataSet;
		/// the file just written is not read back.
		/// </summary>
		public static DataSet FormGet(string id)
		{
			bool isCurrent = false;
			DataSet ds = CacheGetForm (id);
			if(ds != null)
			{
				// This asks the server for the current version number even when the cached file is
				// found, so each form lookup makes at least one service call.
				if(isFormCurrent(id,ds))
				{
				   isCurrent = true;
				}
			}
			if(ds == null || !isCurrent)
			{
				// get from database
				Library.Library library = new Library.Library();
				string data = library.FileGet(id, CurrVersion);
				// The file is written before the XML is parsed, so it exists even if ReadXml then
				// throws.
				CacheSaveForm(data,id);
				TextReader stream = new StringReader(data);
				ds = new DataSet();
				ds.ReadXml(stream, XmlReadMode.Auto);
			}
			return ds;
		}



		/// <summary>
		/// Server bytes are decompressed before caching, so a cache hit returns bytes that are
		/// already decompressed. The id.doc name is shared with UserDocumentGet, so equal ids map
		/// to the same cache file.
		/// </summary>
		public static byte[] FormDocumentGet(string formid)
		{
			byte[] data = CacheGetDocument(formid,".doc");
			if(data == null)
			{
				Library.Library library = new Library.Library();
				data = library.FileDocumentGet(formid);
				if (data != null)
				{
					data = Encryption.Compression.Decompress(data);
					CacheSaveDocument(data,formid, ".doc");
				}
			}
			
			return data;
		}

		public static byte[] UserDocumentGet(string docid)
		{
			byte[] data = CacheGetDocument(docid,".doc");
			if(data == null)
			{
				User.User user = new User.User();
				data = user.FileGet(docid);
				if (data != null)
				{
					CacheSaveDocument(data,docid, ".doc");
				}
			}
			return data;
		}


		/// <summary>
		/// Draft and final PDFs use separate cache names: docid 42 with draft true caches as
		/// 42_Draft.pdf, otherwise as 42.pdf. The server call still gets the bare docid plus the
		/// flag.
		/// </summary>
		public static byte[] UserDocumentGetPDF(string docid, bool draft)
		{
			string documentname = docid;
			
			if(draft)
			{
				documentname = docid + "_Draft";
			}
			
			byte[] data = CacheGetDocument(documentname,".pdf");
			if(data == null)
			{
				User.User user = new User.User();
				data = user.FileGetPDF(docid, draft);
				if (data != null)
				{
					CacheSaveDocument(data,documentname, ".pdf");
				}
			}
			return data;
		}

		/// <summary>
		/// Returns null when no ID.xml file exists. The GetFiles match only serves as an existence
		/// test; the loop body reads the exact path built from ID, not strFile.
		/// </summary>
		private static DataSet CacheGetForm(string ID)
		{
			DataSet ds = null;
			try
			{
				if (!Directory.Exists(CacheDirectory))
				{
					Directory.CreateDirectory(CacheDirectory);
				}
				
				string[] strFileList = Directory.GetFiles(CacheDirectory,ID + ".xml");
				foreach (string strFile in strFileList)
				{
					ds = new DataSet();
					TextReader xmlFile = new StreamReader(CacheDirectory + @"\" + ID + ".xml");

					string data = xmlFile.ReadToEnd () ;
					xmlFile.Close ();
					// The file holds base64 text of the encrypted XML, as written by
					// CacheSaveForm.
					data = Decrypt.DecryptBase64(data,Keys.KeySytaZoWebServices).ToString();
					TextReader stream = new StringReader(data);
					ds.ReadXml(stream, XmlReadMode.Auto);
				}
			}
			catch(Exception e)
			{
				throw e;
			}
			return ds;
		}

		/// <summary>
		/// Follows the same pattern as CacheGetForm for binary files: null when ID plus ext is
		/// absent, otherwise the decrypted file bytes.
		/// </summary>
		private static byte[] CacheGetDocument(string ID, string ext)
		{
			byte[] doc = null;
			try
			{
				if (!Directory.Exists(CacheDirectory))
				{
					Directory.CreateDirectory(CacheDirectory);
				}
				
				string[] strFileList = Directory.GetFiles(CacheDirectory,ID + ext);
				foreach (string strFile in strFileList)
				{
					doc = ReadFile(CacheDirectory + @"\" + ID + ext);
					doc = Decrypt.Decrypt(doc,Keys.KeySytaZoWebServices);
				}

			}
			catch(Exception e)
			{
				throw e;
			}
			return doc;
		}

		/// <summary>
		/// Returns null for a missing file; otherwise reads the whole file in a single ReadBytes
		/// call, sized from FileInfo.Length.
		/// </summary>
		private static byte[] ReadFile(string sPath)
		{
			//Initialize byte array with a null value initially.
			byte[] data = null;

			if (!File.Exists(sPath))
			{
				return data;
			}

			//Use FileInfo object to get file size.
			FileInfo fInfo = new FileInfo(sPath);
			long numBytes = fInfo.Length;

			//Open FileStream to read file
			FileStream fStream = new FileStream(sPath, FileMode.Open, FileAccess.Read);

			//Use BinaryReader to read file stream into byte array.
			BinaryReader br = new BinaryReader(fStream);

			//When you use BinaryReader, you need to supply number of bytes 
			//to read from file.
			//In this case we want to read entire file. 
			//So supplying total number of bytes.
			data = br.ReadBytes((int)numBytes);
			// Closing the BinaryReader also closes the underlying FileStream.
			br.Close();


			return data;
		}

		/// <summary>
		/// With no tables or no rows the cached version stays 0, so the cache counts as current
		/// only if the server also reports 0. A cached 3 against a server 4 returns false, which
		/// makes FormGet download again. A Version outside the Int16 range throws to the caller.
		/// </summary>
		private static bool isFormCurrent(string id, DataSet ds)
		{
			bool isCurrent = false;
			try
			{
				int cachedVersionNumber = 0;
				//get server version
				int currVersionNumber = FormGetCurrVersionNumber(id);
				if(ds.Tables.Count >0)
				{
					if(ds.Tables[0].Rows.Count>0)
					{   //get cached version
						cachedVersionNumber = System.Convert.ToInt16(ds.Tables[0].Rows[0]["Version"]);
					}
				}
				
				if(cachedVersionNumber == currVersionNumber)
					isCurrent = true;
			}
			catch(Exception e)
			{
				throw e;
			}
			return isCurrent;
		}

		private static int FormGetCurrVersionNumber(string formid)
		{
			Library.Library library = new Library.Library();
			return library.FileGetCurrVersionNumber(formid);
		}


		/// <summary>
		/// StreamWriter truncates any existing id.xml. WriteLine adds a newline after the base64
		/// text.
		/// </summary>
		private static void CacheSaveForm(string data, string id)
		{
			if (!Directory.Exists(CacheDirectory))
			{
				Directory.CreateDirectory(CacheDirectory);
			}
			TextWriter xmlFile = new StreamWriter(CacheDirectory + @"\" + id + ".xml");
			data = Encrypt.Encrypt64(data,Keys.KeySytaZoWebServices).ToString();
			xmlFile.WriteLine(data);
			xmlFile.Close();
		}


		private static void CacheSaveDocument(byte[] data, string id, string ext)
		{
			if (!Directory.Exists(CacheDirectory))
			{
				Directory.CreateDirectory(CacheDirectory);
			}

			// FileMode.Create replaces an earlier file of the same name, so a new download
			// overwrites the old entry.
			FileStream fs = new FileStream(CacheDirectory + @"\" + id + ext, FileMode.Create);

			data = Encrypt.Encrypt(data,Keys.KeySytaZoWebServices);

			fs.Write(data,0,data.Length);
			fs.Close();
		}
		#endregion methods
	}
}
