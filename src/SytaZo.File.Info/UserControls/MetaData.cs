/*
 * A user control that shows metadata XML as cards in a grid and hands it back as XML. Setting Data
 * calls Load, which checks the string parses, reads it into a new DataSet and binds the grid to
 * that set's "MetaData" table. Reading Data writes the current DataSet back out with GetXml.
 * Before any load, Data gives the XML of an empty DataSet.
 */
using System.Data;
using System.IO;
using System.Xml;
using System.ComponentModel;
using System.Windows.Forms;
using Janus.Windows.GridEX.EditControls;
using Janus.Windows.GridEX;

namespace SytaZo.File.Info.UserControls
{
	public class MetaData : System.Windows.Forms.UserControl
	{
		private Janus.Windows.GridEX.GridEX grdMetaData;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Starts as an empty DataSet, so Data can be read before any load.
		/// </summary>
		private DataSet dsMetaData = new System.Data.DataSet();
		public MetaData()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

        /// <summary>
        /// Parses the XML into a new DataSet and binds the card view to its "MetaData" table,
        /// so the input needs elements that form a table of that name.
        /// </summary>
        public void Load(string metadata)
        {
            // LoadXml throws on malformed input before the DataSet is replaced, so a bad string
            // leaves the previous data bound.
            System.Xml.XmlDocument MetaDataDoc = new XmlDocument();
            MetaDataDoc.XmlResolver = null;
            MetaDataDoc.LoadXml(metadata);

            System.IO.StringReader xmlSR = new StringReader(metadata);

            XmlReaderSettings readerSettings = new XmlReaderSettings();
            readerSettings.XmlResolver = null;
            // DTDs are parsed, but with no resolver, external references are not fetched.
            readerSettings.DtdProcessing = DtdProcessing.Parse;
            // Each load reads into a new DataSet, so nothing of an earlier load stays.
            dsMetaData = new System.Data.DataSet();
            dsMetaData.ReadXml(XmlReader.Create(xmlSR, readerSettings));

            grdMetaData.DataMember = "MetaData";
            grdMetaData.DataSource = dsMetaData;
            // Builds the grid's columns from the bound table.
            grdMetaData.RetrieveStructure();
                        
        }

        public string Data
        {
            get
            {
                // Gives the DataSet's own XML, which may differ from the string that was loaded.
                return dsMetaData.GetXml();
            }
            set
            {
                Load(value);

            }
        }

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            Janus.Windows.GridEX.GridEXLayout grdMetaData_DesignTimeLayout = new Janus.Windows.GridEX.GridEXLayout();
            global::System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(MetaData));
            this.grdMetaData = new Janus.Windows.GridEX.GridEX();
            ((global::System.ComponentModel.ISupportInitialize)(this.grdMetaData)).BeginInit();
            this.SuspendLayout();
            // 
            // grdMetaData
            // 
            this.grdMetaData.BorderStyle = Janus.Windows.GridEX.BorderStyle.None;
            this.grdMetaData.CardCaptionFormatStyle.Font = new System.Drawing.Font("Browallia New", 15F);
            this.grdMetaData.CardCaptionFormatStyle.FontName = "Arial";
            this.grdMetaData.CardCaptionFormatStyle.FontSize = 10F;
            this.grdMetaData.CardCaptionFormatStyle.ForeColor = System.Drawing.Color.Empty;
            this.grdMetaData.CardCaptionPrefix = "Save InfoFile: Meta Data";
            this.grdMetaData.CardSpacing = 8;
            this.grdMetaData.CardViewGridlines = Janus.Windows.GridEX.CardViewGridlines.Both;
            this.grdMetaData.CardWidth = 533;
            this.grdMetaData.CenterSingleCard = false;
            grdMetaData_DesignTimeLayout.LayoutString = resources.GetString("grdMetaData_DesignTimeLayout.LayoutString");
            this.grdMetaData.DesignTimeLayout = grdMetaData_DesignTimeLayout;
            this.grdMetaData.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grdMetaData.ExpandableGroups = Janus.Windows.GridEX.InheritableBoolean.False;
            this.grdMetaData.GroupByBoxVisible = false;
            this.grdMetaData.Location = new System.Drawing.Point(0, 0);
            this.grdMetaData.Name = "grdMetaData";
            this.grdMetaData.RowHeaders = Janus.Windows.GridEX.InheritableBoolean.True;
            this.grdMetaData.Size = new System.Drawing.Size(549, 460);
            this.grdMetaData.TabIndex = 42;
            this.grdMetaData.View = Janus.Windows.GridEX.View.CardView;
            this.grdMetaData.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007;
            // 
            // MetaData
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.grdMetaData);
            this.Name = "MetaData";
            this.Size = new System.Drawing.Size(549, 460);
            ((global::System.ComponentModel.ISupportInitialize)(this.grdMetaData)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion
	}
}
