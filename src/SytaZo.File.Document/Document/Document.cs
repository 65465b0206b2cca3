/*
 * Subclasses the word-processing library's document type to fetch a user document through Cache
 * and launch it with the shell's associated application. Open dispatches on doctypes. The doc path
 * writes the bytes to a temp .dot file and starts it with the "new" verb. The pdf path either
 * fetches a server-rendered PDF when the license is online, or converts the cached bytes locally
 * to PDF. Both pdf paths treat only the "Reviewed" status as a draft. Each open path sets FormID
 * first, because Status queries the user service with FormID.
 */
using System.IO;
using System.Diagnostics;
using System.Windows.Forms;
using Aspose.Words;
using SytaZo.SystemFramework;
using SytaZo.User;


namespace SytaZo.File.Document
{
	/// <summary>
	/// Summary description for Document.
	/// </summary>
	public class Document : Aspose.Words.Document
	{    
		public enum doctypes {doc, pdf};
		private string _formid = "";

		public void Open (doctypes doctype, string id)
		{
			switch (doctype)
			{
				case doctypes.doc:
					OpenDoc (id);
					break;
				case doctypes.pdf:
					OpenPDF (id);
					break;
			}
		}

		private void OpenDoc (string id)
		{
			FormID = id;
			byte[] data = Cache.UserDocumentGet(id);
			string tempsavepath = SystemFramework.FileManager.getTempSaveName(".dot");
					
			if (data != null)
			{
				FileStream fs = new FileStream (tempsavepath, FileMode.Create);
				fs.Write (data,0,data.Length);
				fs.Close();
			}
			
			ProcessStartInfo pr = new ProcessStartInfo();
			// Uses the shell verb "new" rather than the default open verb.
			pr.Verb="new";
			pr.FileName=tempsavepath ;

			System.Diagnostics.Process.Start(pr);
		}

		private void OpenPDF (string id)
		{
			FormID = id;
			if (SystemFramework.Helper.License.License.isOnline)
			{
				OpenPDFOnline (id);
			}
			else
			{
				OpenPDFLocal (id);
			}
		}

		private void OpenPDFLocal (string id)
		{
			var pr = new ProcessStartInfo();

			// The local path reads the .doc cache entry, not the PDF cache, and converts it here.
			byte[] data = Cache.UserDocumentGet(id);
			var filepath = SystemFramework.FileManager.getTempSaveName (".pdf");

			if (data != null)
			{
				FileStream fs = new FileStream (filepath, FileMode.Create);
				fs.Write (data,0,data.Length);
				fs.Close();
			}

			// open document
			var pdfretaildoc = new Aspose.Words.Document(filepath);

			// Add Watermark if Draft
			if (Status != "Final")
			{
				if (Status == "Reviewed")
					{
					SytaZo.Assembly.Assembler assembler = new SytaZo.Assembly.Assembler();
					assembler.WaterMarkApply(pdfretaildoc, "Draft");
					}
			}
            
			// Show PDF

			var temppdfretaildoc = SystemFramework.FileManager.getTempSaveName (".pdf");
			// Saves to a second temp path, and that converted file is the one launched.
			pdfretaildoc.Save(temppdfretaildoc, SaveFormat.Pdf);           

			pr.FileName = temppdfretaildoc;

			System.Diagnostics.Process.Start(pr);
		}

		private void OpenPDFOnline (string id)
		{
			var pr = new ProcessStartInfo();

			// get draft
			bool draft = false;
			if (Status != "Final")
			{
				if (Status == "Reviewed")
				{
					draft = true;
				}
			}

			// The draft flag selects a separate cached PDF and a separate server rendering.
			byte[] data = Cache.UserDocumentGetPDF(id, draft);
			var filepath = SystemFramework.FileManager.getTempSaveName (".pdf");

			if (data != null)
			{
				FileStream fs = new FileStream (filepath, FileMode.Create);
				fs.Write (data,0,data.Length);
				fs.Close();
			}

			pr.FileName = filepath;

			System.Diagnostics.Process.Start(pr);
		}

		/// <summary>
		/// Sets FormID and writes the bytes to a temp .doc without starting a process.
		/// </summary>
		public void Open(string formid)
		{
			
			FormID = formid;
			byte[] data = Cache.UserDocumentGet(formid);
			string tempsavepath = SystemFramework.FileManager.getTempSaveName(".doc");
					
			if (data != null)
			{
				FileStream fs = new FileStream (tempsavepath, FileMode.Create);
				fs.Write (data,0,data.Length);
				fs.Close();
			}
		}

		public string FormID 
		{
			get {return _formid;}
			set {_formid = value;}
		}

		/// <summary>
		/// Each read calls the user service, so an open method that tests Status twice makes two
		/// calls.
		/// </summary>
		public string Status
		{
			get
			{
				SytaZo.User.User user = new SytaZo.User.User();
				return user.FileGetStatus(FormID);
			}
		}
	}
}
