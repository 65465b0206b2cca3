using System;
using System.Windows.Forms;

namespace SytaZo.SystemFramework
{
	/// <summary>
	/// Reports an exception to the user.
	/// </summary>
	public sealed class ExceptionHandler
	{
		/// <summary>
		/// Reports the message together with the exception's details.
		/// </summary>
		public static void HandleException( Exception ex )
		{
			HandleException( ex, true );
		}

		/// <summary>
		/// Reports the message; showDetails adds the exception's type and stack trace, which a
		/// plain report to the user, such as a missing file, leaves out.
		/// </summary>
		public static void HandleException( Exception ex, bool showDetails )
		{
			string text = ex.Message;
			if( showDetails )
			{
				text += Environment.NewLine + Environment.NewLine + ex.GetType( ).FullName + Environment.NewLine + ex.StackTrace;
			}
			MessageBox.Show( text, Product.Name, MessageBoxButtons.OK, MessageBoxIcon.Error );
		}
	}
}
