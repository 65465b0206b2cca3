namespace SytaZo.Clauses.Datasets {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.Xml.Serialization.XmlRootAttribute("ClauseLibrary")]
    public partial class ClauseLibrary : global::System.Data.DataSet {
        
        private ClauseDataTable tableClause;
        
        public ClauseLibrary() {
            this.DataSetName = "ClauseLibrary";
            this.tableClause = new ClauseDataTable();
            base.Tables.Add(this.tableClause);
        }
        
        public ClauseDataTable _Clause {
            get {
                return this.tableClause;
            }
        }
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class ClauseDataTable : global::System.Data.DataTable {
            
            public ClauseDataTable() {
                this.TableName = "Clause";
                global::System.Data.DataColumn columnID = new global::System.Data.DataColumn("ID", typeof(int));
                columnID.AutoIncrement = true;
                columnID.AutoIncrementSeed = 1;
                this.Columns.Add(columnID);
                this.Columns.Add(new global::System.Data.DataColumn("Name", typeof(string)));
                this.Columns.Add(new global::System.Data.DataColumn("Description", typeof(string)));
                this.Columns.Add(new global::System.Data.DataColumn("FileName", typeof(string)));
                this.PrimaryKey = new global::System.Data.DataColumn[] {
                            columnID};
            }
            
            public ClauseRow NewClauseRow() {
                return ((ClauseRow)(this.NewRow()));
            }
            
            public void AddClauseRow(ClauseRow row) {
                this.Rows.Add(row);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new ClauseRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(ClauseRow);
            }
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class ClauseRow : global::System.Data.DataRow {
            
            internal ClauseRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
            }
        }
    }
}
