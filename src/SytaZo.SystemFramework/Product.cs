/*
 * Fetches one product record from a web service and exposes its fields as static string
 * properties. Load stores the service's "Product" table in a shared static field, and each
 * property reads a column from that table's first row. Until Load has stored a table, or when the
 * table has no rows, each property returns its own built-in default. Any exception during loading
 * is swallowed, so a failed call leaves whatever table was stored before, or null.
 */
using System;
using System.Windows.Forms;
using SytaZo.SystemFramework;
using System.Data;
using System.Web;

namespace SytaZo.SystemFramework
{
	/// <summary>
	/// Product Information
	/// </summary>
	public sealed class Product
	{
		/// <summary>
		/// Shared by every property; stays null until Load finds a "Product" table, and only row 0
		/// is ever read.
		/// </summary>
		static System.Data.DataTable dt;

		/// <summary>
		/// The ProductName argument is not used; the service is always queried for "SytaZo".
		/// </summary>
		public static void Load( string ProductName )
		{
			try
			{
				Qualetra.ProductServices.ProductServices p = new Qualetra.ProductServices.ProductServices( );
				p.Proxy = System.Net.WebProxy.GetDefaultProxy( );
				// The proxy and the service call both use the process's default credentials, so an
				// authenticating proxy receives the current user's identity.
				p.Proxy.Credentials = System.Net.CredentialCache.DefaultCredentials;
				p.Credentials = System.Net.CredentialCache.DefaultCredentials;
				System.Data.DataSet d = p.Product( "SytaZo" );
				// If the dataset or table is missing, dt is not overwritten, so a later failed
				// Load keeps earlier data.
				if( d != null && d.Tables[ "Product" ] != null )
				{
					dt = d.Tables[ "Product" ];
				}
			}
			catch( System.Exception )
			{
			}
		}

		public static string Name
		{
			get
			{
				if( dt == null || dt.Rows.Count == 0 ) return "SytaZo";

				// A DBNull column value yields an empty string here, not the default; a missing
				// column throws to the caller.
				return dt.Rows[ 0 ][ "Name" ].ToString( );
			}
		}

		public static string CurrentVersion
		{
			get
			{
				if( dt == null || dt.Rows.Count == 0 ) return "Unknown";

				return dt.Rows[ 0 ][ "CurrentVersion" ].ToString( );
			}
		}

		public static string Description
		{
			get
			{
				if( dt == null || dt.Rows.Count == 0 ) return "Unknown - Unable to contact Welleza.";

				return dt.Rows[ 0 ][ "Description" ].ToString( );
			}
		}

		public static string URLException
		{
			get
			{
				if( dt == null || dt.Rows.Count == 0 ) return "http://www.vendor.example/Exception.asmx";

				return dt.Rows[ 0 ][ "URLException" ].ToString( );
			}
		}

		public static string URLDemo
		{
			get
			{
                if (dt == null || dt.Rows.Count == 0) return "http://www.vendor.example/Flash/MyFirstForm.htm";

                // Only URLDemo guards the column lookup, so a table without this column falls back
                // to the same default instead of throwing.
                try
                {
                    return dt.Rows[0]["URLDemo"].ToString();
                }
                catch
                {
                    return "http://www.vendor.example/Flash/MyFirstForm.htm";
                }
			}
		}

		public static string URLDownload
		{
			get
			{
				if( dt == null || dt.Rows.Count == 0 ) return "http://www.vendor.example/files/download1.aspx";

				return dt.Rows[ 0 ][ "URLDownload" ].ToString( );
			}
		}

		public static string URLForum
		{
			get
			{
				if( dt == null || dt.Rows.Count == 0 ) return "http://www.vendor.example/Forums.aspx";

				return dt.Rows[ 0 ][ "URLForum" ].ToString( );
			}
		}

		public static string URLHomePage
		{
			get
			{
				if( dt == null || dt.Rows.Count == 0 ) return "http://www.vendor.example";

				return dt.Rows[ 0 ][ "URLHomePage" ].ToString( );
			}
		}

		public static string URLRegistration
		{
			get
			{
				if( dt == null || dt.Rows.Count == 0 ) return "http://www.vendor.example/registration.asmx";

				return dt.Rows[ 0 ][ "URLRegistration" ].ToString( );
			}
		}

		public static string URLFeedBack
		{
			get
			{
				if( dt == null || dt.Rows.Count == 0 ) return "http://www.vendor.example/feedback.asmx";

				return dt.Rows[ 0 ][ "URLFeedBack" ].ToString( );
			}
		}


		public static string URLNews
		{
			get
			{
				if( dt == null || dt.Rows.Count == 0 ) return "http://www.vendor.example/QualetraFormsRss.xml";

				return dt.Rows[ 0 ][ "URLNews" ].ToString( );
			}
		}
		

		public static string URLBuyNow
		{
			get
			{
				if( dt == null || dt.Rows.Count == 0 ) return "http://www.vendor.example//WelleZaShop.aspx";

				return dt.Rows[ 0 ][ "URLBuyNow" ].ToString( );
			}
		}
	}
}
