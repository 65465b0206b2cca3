using System.Data;
using System.ComponentModel;
using System.Windows.Forms;


namespace SytaZo.Library.UserControls
{
	/// <summary>
	/// Summary description for FileReviewer.
	/// </summary>
	public partial class FileReviewer : System.Windows.Forms.UserControl
	{
		private DataSet _dsData = null; 
		private string _fileid = "";
		private bool _isdirty = false;

		public FileReviewer()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary>
		/// This function loads the reviewers for a particular file
		/// </summary>
		/// <param name="fileid">The fileid for which to load the reviewers</param>
		public void LoadReviewers(string fileid)
		{
			Library oLibrary = new Library();
			// FileID is stored here because SaveData later sends the rows under this id.
			FileID = fileid;

			_dsData = oLibrary.FileReviewersGet(fileid);
			this.gridMain.DataMember = "FileReviewers";
			this.gridMain.DataSource = _dsData;
		}

		/// <summary>
		/// This is the fileid of the file for which the data is to be loaded.
		/// </summary>
		public string FileID
		{
			get
			{
				return _fileid;
			}
			set
			{
				_fileid = value;
			}
		}

		/// <summary>
		/// Call LoadReviewers first, because _dsData is null until then. FileID is sent as it
		/// stands, so if it is set after loading, the loaded rows are saved under that other file.
		/// </summary>
		public void SaveData()
		{
			Library oLibrary = new Library();
			// The whole DataSet is sent as XML, unchanged rows included.
			oLibrary.FileReviewersUpdate(_dsData.GetXml(), FileID);
			_isdirty = false;
		}

	}
}
