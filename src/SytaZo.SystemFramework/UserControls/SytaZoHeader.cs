using System.Drawing;
using System.Windows.Forms;

namespace SytaZo.SystemFramework.UserControls
{
	/// <summary>
	/// The banner at the top of the licence forms: the product's name.
	/// </summary>
	public class SytaZoHeader : UserControl
	{
		private Label lblTitle;

		public SytaZoHeader( )
		{
			lblTitle = new Label( );
			lblTitle.Dock = DockStyle.Fill;
			lblTitle.Padding = new Padding( 12, 0, 0, 0 );
			lblTitle.TextAlign = ContentAlignment.MiddleLeft;
			lblTitle.Font = new Font( "Verdana", 14F, FontStyle.Bold );
			lblTitle.Text = Product.Name;
			Controls.Add( lblTitle );
			Size = new Size( 400, 50 );
		}
	}
}
