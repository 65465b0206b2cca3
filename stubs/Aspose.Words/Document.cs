// Stand-in for Aspose.Words, a paid Word renderer that is not to be used: a document holds a
// file's bytes, and saving it as PDF hands the rendering on to LibreOffice (soffice), with the
// watermark text when one was set. Only the members the parts call.
using System;
using System.Diagnostics;
using System.IO;

namespace Aspose.Words
{
	public enum SaveFormat
	{
		Pdf
	}

	/// <summary>
	/// The text drawn across every page when the document is saved.
	/// </summary>
	public class Watermark
	{
		internal string Text;

		public void SetText(string text)
		{
			Text = text;
		}
	}

	public class Document
	{
		private byte[] _data = new byte[0];
		private readonly Watermark _watermark = new Watermark();

		public Document()
		{
		}

		/// <summary>
		/// Holds the file's bytes; the name's extension does not matter, LibreOffice reads the
		/// format from the content.
		/// </summary>
		public Document(string fileName)
		{
			_data = File.ReadAllBytes(fileName);
		}

		public Watermark Watermark
		{
			get { return _watermark; }
		}

		public void Save(string fileName, SaveFormat format)
		{
			string dir = Path.Combine(Path.GetTempPath(), "Aspose.Words." + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(dir);
			try
			{
				string source = Path.Combine(dir, "document.doc");
				File.WriteAllBytes(source, _data);
				string filter = "pdf:writer_pdf_Export";
				if (_watermark.Text != null)
					filter += ":{\"Watermark\":{\"type\":\"string\",\"value\":\"" + _watermark.Text + "\"}}";
				string profile = new Uri(Path.Combine(Path.GetTempPath(), "Aspose.Words.profile")).AbsoluteUri;
				var info = new ProcessStartInfo("soffice", Quote("-env:UserInstallation=" + profile)
					+ " --headless --convert-to " + Quote(filter) + " --outdir " + Quote(dir) + " " + Quote(source));
				info.UseShellExecute = false;
				info.RedirectStandardOutput = true;
				info.RedirectStandardError = true;
				using (Process soffice = Process.Start(info))
				{
					string errors = soffice.StandardError.ReadToEnd();
					soffice.StandardOutput.ReadToEnd();
					soffice.WaitForExit();
					string pdf = Path.Combine(dir, "document.pdf");
					if (!File.Exists(pdf))
						throw new InvalidOperationException("LibreOffice made no PDF: " + errors);
					File.Copy(pdf, fileName, true);
				}
			}
			finally
			{
				Directory.Delete(dir, true);
			}
		}

		private static string Quote(string argument)
		{
			return "\"" + argument.Replace("\"", "\\\"") + "\"";
		}
	}
}
