/*
 * Edits a clause library held in a typed DataSet, shown in a card-view grid through a binding
 * source, and moves it to and from XML by file path or by string through Data. Loading clears
 * every table first, so new rows replace the old ones instead of merging with them. Saving first
 * commits the grid's pending edit, then writes the XML and remembers the path so later saves skip
 * the dialog. Leaving the grid triggers a save.
 */
using System.Windows.Forms;
using SytaZo.Forms;

namespace SytaZo.Clauses.UserControls
{
    using System;
    using System.Windows.Forms;

    using SytaZo.SystemFramework;

    public partial class Clause : UserControl
    {
        private bool m_isDirty = false;
        /// <summary>
        /// Path of the last file loaded or saved; when it is empty or the file no longer exists,
        /// SaveData asks for a name instead.
        /// </summary>
        private string m_fName = "";
      public Clause()
      {
          InitializeComponent();
      }

      /// <summary>
      /// The getter returns the dataset as XML; the setter clears all tables before reading, so the
      /// result holds only the rows in the given string.
      /// </summary>
      public string Data
      {
          get
          {
            return this.dsClause.GetXml();
          }
          set
          {
              this.Clear();
              System.IO.StringReader reader = new System.IO.StringReader(value);
              this.dsClause.ReadXml(reader);
              this.setDirty(false);
          }
          
      }

      public bool isDirty
      {
          get
          {
              return this.m_isDirty;
          }
          set
          {
              this.m_isDirty = value;
              this.setDirty(value);
          }
      }

      private void setDirty(bool isDirty)
      {
      }

      public void LoadFile()
      {
          System.Windows.Forms.OpenFileDialog dlg = new System.Windows.Forms.OpenFileDialog();
          dlg.DefaultExt = "cxml";
          dlg.Filter = "SytaZo Clause File (*.cxml;*.xml)|*.cxml; *.xml";
          if (dlg.ShowDialog() == DialogResult.OK)
          {
              this.LoadFile(dlg.FileName);
          }
      }
      /// <summary>
      /// When the file does not exist, nothing changes: the current rows and the remembered path
      /// stay as they were.
      /// </summary>
      public void LoadFile(string fName)
      {
          if (System.IO.File.Exists(fName))
          {
              Clear();
              this.dsClause.ReadXml(fName);
              m_fName = fName;
              setDirty(false);
          }

      }


      /// <summary>
      /// Starts over with one empty clause row and forgets the path, so the next save prompts for a
      /// file name.
      /// </summary>
      public void LoadNew()
      {
          Clear();
          m_fName = "";
          Datasets.ClauseLibrary.ClauseRow row = this.dsClause._Clause.NewClauseRow();
          this.dsClause._Clause.AddClauseRow(row);
          setDirty(false);
      }
      /// <summary>
      /// Only rows are removed; the tables and their schema remain for the next ReadXml or
      /// NewClauseRow.
      /// </summary>
      private void Clear()
      {
          foreach (System.Data.DataTable dt in this.dsClause.Tables)
          {
              dt.Clear();
          }
      }

      /// <summary>
      /// An empty name from a cancelled dialog skips the save.
      /// </summary>
      public void SaveData()
      {
          if (System.IO.File.Exists(m_fName))
              this.SaveData(m_fName);
          else
          {
              string fName = getSaveName();
              if (fName.Length > 0)
                  SaveData(fName);
          }
      }

      public void SaveData(string fName)
      {
          // Pushes the cell being edited into the dataset; without this, the last typed value
          // would be missing from the file.
          this.grdClause.UpdateData();
          this.dsClause.WriteXml(fName);
          m_fName = fName;
          this.setDirty(false);

      }

      private string getSaveName()
      {
          System.Windows.Forms.SaveFileDialog dlg = new System.Windows.Forms.SaveFileDialog();
          dlg.DefaultExt = "cxml";
          dlg.Filter = "SytaZo Clause File (*.cxml;*.xml)|*.cxml; *.xml";
          if (dlg.ShowDialog() == DialogResult.OK)
              return dlg.FileName;
          else
              return "";

      }
    private void btnSave_Click(object sender, EventArgs e)
    {
        SaveData();
    }

      private void btnNew_Click(object sender, EventArgs e)
      {
          LoadNew();
      }

      private void btnLoad_Click(object sender, EventArgs e)
      {
          LoadFile();
      }

      private void grdClauses_CellUpdated(object sender, Janus.Windows.GridEX.ColumnActionEventArgs e)
      {
          this.isDirty = true;
      }


      private void grdClause_CellUpdated(object sender, Janus.Windows.GridEX.ColumnActionEventArgs e)
      {
          this.isDirty = true;
      }

      private void txtLibName_Validated(object sender, System.EventArgs e)
      {
          

      }

      /// <summary>
      /// Ends the pending row edit before any toolbar action, so add, delete and save work on
      /// committed values.
      /// </summary>
      private void bnMain_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
      {
          this.bsMain.EndEdit();
      }

      private void grdClause_ColumnButtonClick(object sender, Janus.Windows.GridEX.ColumnActionEventArgs e)
      {
          try
          {
              System.Windows.Forms.OpenFileDialog dlg = new System.Windows.Forms.OpenFileDialog();
              // The column's Tag supplies this dialog's filter; if Tag is missing, the exception
              // goes to ExceptionHandler and the cell is left unchanged.
              dlg.Filter = e.Column.Tag.ToString();
              if (dlg.ShowDialog() == DialogResult.OK)
              {
                  this.grdClause.SetValue(e.Column.Key, dlg.FileName);
              }
          }
          catch(Exception ex)
          {
              ExceptionHandler.HandleException(ex);
          }
      }

      private void grdClause_CellEdited(object sender, Janus.Windows.GridEX.ColumnActionEventArgs e)
      {
      }

      /// <summary>
      /// Each time focus leaves the grid, the data is saved, which may open the save dialog.
      /// </summary>
      private void grdClause_Validated(object sender, System.EventArgs e)
      {
          SaveData();
      }

      public void Print()
      {
          SytaZo.Forms.PrintPreview dlg = new PrintPreview();
          // The preview prints the grid through the print document that the designer linked to
          // grdClause.
          dlg.Show(gridPrintPreview, this.ParentForm);
      }

      private void btnPrint_Click(object sender, EventArgs e)
      {
          Print();
      }
    }
}
