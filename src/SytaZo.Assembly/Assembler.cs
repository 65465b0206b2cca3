namespace SytaZo.Assembly
{
	/// <summary>
	/// Works on the documents that the program assembles.
	/// </summary>
	public class Assembler
	{
		/// <summary>
		/// Puts text across every page of document as its watermark, drawn when the document is
		/// saved.
		/// </summary>
		public void WaterMarkApply(Aspose.Words.Document document, string text)
		{
			document.Watermark.SetText(text);
		}
	}
}
