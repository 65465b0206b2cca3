using System.Data;
using System.ComponentModel;
using System.Windows.Forms;

namespace SytaZo.Library.UserControls
{
	/// <summary>
	/// Summary description for Permissions.
	/// </summary>
	public partial class Permissions : System.Windows.Forms.UserControl
	{
		private DataSet _Data = null; 

		public Permissions()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();	
		}

		/// <summary>
		/// This function loads the permissions of a user on a particular folder
		/// </summary>
		/// <param name="folderid">The folderid for which to load the permissions</param>
		/// <param name="userid">The userid for which to load the permissions</param>
		public void LoadPermissions(string folderid, string userid)
		{
			Library oLibrary = new Library();
			_Data = oLibrary.FolderUserPermissionsGet(folderid, userid);
			// DataMember names the table inside the DataSet that the grid shows. It is set before
			// DataSource so the grid binds to that table.
			this.gridMain.DataMember = "FolderPermission";
			this.gridMain.DataSource = _Data;
		}

		public void SavePermissions(string userid)
		{
			Library oLibrary = new Library();
			// Call LoadPermissions first, because _Data stays null until then. GetXml serializes
			// the whole DataSet, so every row is sent, including unchanged ones.
			oLibrary.FolderUserPermissionsUpdate(_Data.GetXml(), userid);
		}

	}
}
