/*
 * Builds the material data set from six typed tables, five named relations between them, and a
 * default value for every column that does not number itself. The row classes navigate these
 * relations by name, from child to parent and from parent to children, so the names given in the
 * constructor must match the names used in the row accessors. The relations create no constraints
 * and serve only navigation: child values are not checked against parents, and nothing cascades on
 * change or delete. Each table offers typed New, Add, Remove and FindBy helpers, and FindBy
 * searches the primary key.
 */
using System;
using System.Data;
using SeldaRio.BatchXpert.DataBase;

namespace SeldaRio.BatchXpert
{
    /// <summary>
    /// Typed data set of the material database (catalog Material): base materials, material types, materials, their
    /// status, suppliers and supplier contacts.
    /// </summary>
    [Serializable]
    [System.ComponentModel.DesignerCategory("code")]
    public class MaterialDataSet : DataSet
    {
        /// <summary>
        /// All tables are added before any relation, because each relation looks up its columns
        /// through Tables by name; a relation created before its tables would get null from
        /// Tables[...].
        /// </summary>
        public MaterialDataSet()
        {
            DataSetName = "MaterialDataSet";
            Tables.Add(new M_STATUSDataTable());
            Tables.Add(new M_MATERIAL_BASICDataTable());
            Tables.Add(new M_MATERIAL_TYPEDataTable());
            Tables.Add(new M_SUPPLIERDataTable());
            Tables.Add(new M_SUPPLIER_CONTACTDataTable());
            Tables.Add(new M_MATERIALDataTable());
            // The final false builds the relation without a UniqueConstraint on the parent or a
            // ForeignKeyConstraint on the child. A type may then hold a basic NO that no row has,
            // and GetParentRow returns null for it. Child rows that hold a parent's local number,
            // such as -1, also keep that number after the database gives the parent its real one.
            Relations.Add(new DataRelation("FK_M_MATERIAL_TYPE_M_MATERIAL_BASIC", Tables["M_MATERIAL_BASIC"].Columns["NO"], Tables["M_MATERIAL_TYPE"].Columns["M_MATERIAL_BASIC_NO"], false));
            // M_MATERIAL_TYPE is the child of the previous relation and the parent in this one, so
            // basics, types and materials form a chain of two levels.
            Relations.Add(new DataRelation("FK_M_MATERIAL_TYPE_M_MATERIAL", Tables["M_MATERIAL_TYPE"].Columns["NO"], Tables["M_MATERIAL"].Columns["M_MATERIAL_TYPE_NO"], false));
            // A material has three parents, type, supplier and status, each reached through its
            // own foreign key column.
            Relations.Add(new DataRelation("FK_M_MATERIAL_M_SUPPLIER", Tables["M_SUPPLIER"].Columns["NO"], Tables["M_MATERIAL"].Columns["M_SUPPLIER_NO"], false));
            Relations.Add(new DataRelation("FK_M_MATERIAL_M_STATUS", Tables["M_STATUS"].Columns["NO"], Tables["M_MATERIAL"].Columns["M_STATUS_NO"], false));
            // Suppliers are the parent in two relations, to materials and to contacts, which is
            // why M_SUPPLIERRow has two child accessors.
            Relations.Add(new DataRelation("FK_M_SUPPLIER_CONTACT_M_SUPPLIER", Tables["M_SUPPLIER"].Columns["NO"], Tables["M_SUPPLIER_CONTACT"].Columns["M_SUPPLIER_NO"], false));
            // new rows start with values that the typed getters can read: "" for texts, 0 for numbers, today for dates
            foreach (DataTable table in Tables)
                foreach (DataColumn column in table.Columns)
                    if (!column.AutoIncrement)
                        column.DefaultValue = column.DataType == typeof(string) ? "" : column.DataType == typeof(DateTime) ? (object)DateTime.Today : Convert.ChangeType(0, column.DataType);
        }

        /// <summary>
        /// Each accessor looks up its table by name and casts it. The cast holds because the
        /// constructor added an instance of exactly that class under that name.
        /// </summary>
        public M_STATUSDataTable M_STATUS { get { return (M_STATUSDataTable)Tables["M_STATUS"]; } }
        public M_MATERIAL_BASICDataTable M_MATERIAL_BASIC { get { return (M_MATERIAL_BASICDataTable)Tables["M_MATERIAL_BASIC"]; } }
        public M_MATERIAL_TYPEDataTable M_MATERIAL_TYPE { get { return (M_MATERIAL_TYPEDataTable)Tables["M_MATERIAL_TYPE"]; } }
        public M_SUPPLIERDataTable M_SUPPLIER { get { return (M_SUPPLIERDataTable)Tables["M_SUPPLIER"]; } }
        public M_SUPPLIER_CONTACTDataTable M_SUPPLIER_CONTACT { get { return (M_SUPPLIER_CONTACTDataTable)Tables["M_SUPPLIER_CONTACT"]; } }
        public M_MATERIALDataTable M_MATERIAL { get { return (M_MATERIALDataTable)Tables["M_MATERIAL"]; } }

        [Serializable]
        public class M_STATUSDataTable : TypedDataTable<M_STATUSRow>
        {
            /// <summary>
            /// NO is a key without "+", so the caller numbers status rows. The defaults loop gives
            /// NO the value 0, so if two new rows are added without their own NO, the second
            /// clashes with the first on the primary key and Rows.Add throws ConstraintException.
            /// </summary>
            public M_STATUSDataTable() : base("M_STATUS", "NO int*, TEXT_0 string, TEXT_1 string, TEXT_2 string") { }
            /// <summary>
            /// NewRow returns a detached row that is already filled with the column defaults; it
            /// joins the table only through the Add helper.
            /// </summary>
            public M_STATUSRow NewM_STATUSRow() { return (M_STATUSRow)NewRow(); }
            public void AddM_STATUSRow(M_STATUSRow row) { Rows.Add(row); }
            /// <summary>
            /// Rows.Remove takes the row out of the table at once, so a later adapter Update sends
            /// no DELETE for it, whereas DataRow.Delete only marks the row as deleted.
            /// </summary>
            public void RemoveM_STATUSRow(M_STATUSRow row) { Rows.Remove(row); }
            /// <summary>
            /// Returns null when no row has this NO.
            /// </summary>
            public M_STATUSRow FindByNO(int NO) { return FindRow(NO); }
        }

        public class M_STATUSRow : DataRow
        {
            internal M_STATUSRow(DataRowBuilder rb) : base(rb) { }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            /// <summary>
            /// The cast to M_MATERIALRow[] relies on the child table's GetRowType, which
            /// TypedDataTable overrides, so the array that DataRow builds has the typed row class
            /// as its element type.
            /// </summary>
            public M_MATERIALRow[] GetM_MATERIALRows() { return (M_MATERIALRow[])GetChildRows(Table.ChildRelations["FK_M_MATERIAL_M_STATUS"]); }
        }

        [Serializable]
        public class M_MATERIAL_BASICDataTable : TypedDataTable<M_MATERIAL_BASICRow>
        {
            /// <summary>
            /// The "+" makes NO an identity key: new rows get -1, then -2, and so on, and the
            /// defaults loop leaves this column alone.
            /// </summary>
            public M_MATERIAL_BASICDataTable() : base("M_MATERIAL_BASIC", "NO int*+, TEXT_0 string, TEXT_1 string, TEXT_2 string, REMARK string") { }
            public M_MATERIAL_BASICRow NewM_MATERIAL_BASICRow() { return (M_MATERIAL_BASICRow)NewRow(); }
            public void AddM_MATERIAL_BASICRow(M_MATERIAL_BASICRow row) { Rows.Add(row); }
            public void RemoveM_MATERIAL_BASICRow(M_MATERIAL_BASICRow row) { Rows.Remove(row); }
            public M_MATERIAL_BASICRow FindByNO(int NO) { return FindRow(NO); }
        }

        public class M_MATERIAL_BASICRow : DataRow
        {
            internal M_MATERIAL_BASICRow(DataRowBuilder rb) : base(rb) { }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string REMARK { get { return this.Field<string>("REMARK"); } set { this["REMARK"] = value; } }
            /// <summary>
            /// Returns the types whose M_MATERIAL_BASIC_NO equals this row's NO, or an empty array
            /// if there are none.
            /// </summary>
            public M_MATERIAL_TYPERow[] GetM_MATERIAL_TYPERows() { return (M_MATERIAL_TYPERow[])GetChildRows(Table.ChildRelations["FK_M_MATERIAL_TYPE_M_MATERIAL_BASIC"]); }
        }

        [Serializable]
        public class M_MATERIAL_TYPEDataTable : TypedDataTable<M_MATERIAL_TYPERow>
        {
            /// <summary>
            /// M_MATERIAL_BASIC_NO is not checked against the basics table. It starts at 0 on a new
            /// row.
            /// </summary>
            public M_MATERIAL_TYPEDataTable() : base("M_MATERIAL_TYPE", "NO int*+, M_MATERIAL_BASIC_NO int, TEXT_0 string, TEXT_1 string, TEXT_2 string, ENG_UNIT string, REMARK string") { }
            public M_MATERIAL_TYPERow NewM_MATERIAL_TYPERow() { return (M_MATERIAL_TYPERow)NewRow(); }
            public void AddM_MATERIAL_TYPERow(M_MATERIAL_TYPERow row) { Rows.Add(row); }
            public void RemoveM_MATERIAL_TYPERow(M_MATERIAL_TYPERow row) { Rows.Remove(row); }
            public M_MATERIAL_TYPERow FindByNO(int NO) { return FindRow(NO); }
        }

        public class M_MATERIAL_TYPERow : DataRow
        {
            internal M_MATERIAL_TYPERow(DataRowBuilder rb) : base(rb) { }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public int M_MATERIAL_BASIC_NO { get { return this.Field<int>("M_MATERIAL_BASIC_NO"); } set { this["M_MATERIAL_BASIC_NO"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string ENG_UNIT { get { return this.Field<string>("ENG_UNIT"); } set { this["ENG_UNIT"] = value; } }
            public string REMARK { get { return this.Field<string>("REMARK"); } set { this["REMARK"] = value; } }
            /// <summary>
            /// The getter returns null when no basic row has the NO held in M_MATERIAL_BASIC_NO.
            /// The setter copies the parent's NO into that column, so setting a parent that is
            /// still numbered -1 leaves -1 in the child.
            /// </summary>
            public M_MATERIAL_BASICRow M_MATERIAL_BASICRow { get { return (M_MATERIAL_BASICRow)GetParentRow(Table.ParentRelations["FK_M_MATERIAL_TYPE_M_MATERIAL_BASIC"]); } set { SetParentRow(value, Table.ParentRelations["FK_M_MATERIAL_TYPE_M_MATERIAL_BASIC"]); } }
            /// <summary>
            /// Returns the materials whose M_MATERIAL_TYPE_NO equals this row's NO.
            /// </summary>
            public M_MATERIALRow[] GetM_MATERIALRows() { return (M_MATERIALRow[])GetChildRows(Table.ChildRelations["FK_M_MATERIAL_TYPE_M_MATERIAL"]); }
        }

        [Serializable]
        public class M_SUPPLIERDataTable : TypedDataTable<M_SUPPLIERRow>
        {
            /// <summary>
            /// NO is the only key and numbers itself, while every text column defaults to "", so a
            /// new supplier reads empty strings rather than null.
            /// </summary>
            public M_SUPPLIERDataTable() : base("M_SUPPLIER", "NO int*+, NAME string, STREET string, ZIPCODE string, CITY string, STATE string, COUNTRY string, TELEPHONE string, FAX string, EMAIL string, REMARK string") { }
            public M_SUPPLIERRow NewM_SUPPLIERRow() { return (M_SUPPLIERRow)NewRow(); }
            public void AddM_SUPPLIERRow(M_SUPPLIERRow row) { Rows.Add(row); }
            public void RemoveM_SUPPLIERRow(M_SUPPLIERRow row) { Rows.Remove(row); }
            public M_SUPPLIERRow FindByNO(int NO) { return FindRow(NO); }
        }

        public class M_SUPPLIERRow : DataRow
        {
            internal M_SUPPLIERRow(DataRowBuilder rb) : base(rb) { }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string NAME { get { return this.Field<string>("NAME"); } set { this["NAME"] = value; } }
            public string STREET { get { return this.Field<string>("STREET"); } set { this["STREET"] = value; } }
            public string ZIPCODE { get { return this.Field<string>("ZIPCODE"); } set { this["ZIPCODE"] = value; } }
            public string CITY { get { return this.Field<string>("CITY"); } set { this["CITY"] = value; } }
            public string STATE { get { return this.Field<string>("STATE"); } set { this["STATE"] = value; } }
            public string COUNTRY { get { return this.Field<string>("COUNTRY"); } set { this["COUNTRY"] = value; } }
            public string TELEPHONE { get { return this.Field<string>("TELEPHONE"); } set { this["TELEPHONE"] = value; } }
            public string FAX { get { return this.Field<string>("FAX"); } set { this["FAX"] = value; } }
            public string EMAIL { get { return this.Field<string>("EMAIL"); } set { this["EMAIL"] = value; } }
            public string REMARK { get { return this.Field<string>("REMARK"); } set { this["REMARK"] = value; } }
            /// <summary>
            /// Returns the materials that name this supplier; contacts come from the second
            /// relation, below.
            /// </summary>
            public M_MATERIALRow[] GetM_MATERIALRows() { return (M_MATERIALRow[])GetChildRows(Table.ChildRelations["FK_M_MATERIAL_M_SUPPLIER"]); }
            public M_SUPPLIER_CONTACTRow[] GetM_SUPPLIER_CONTACTRows() { return (M_SUPPLIER_CONTACTRow[])GetChildRows(Table.ChildRelations["FK_M_SUPPLIER_CONTACT_M_SUPPLIER"]); }
        }

        [Serializable]
        public class M_SUPPLIER_CONTACTDataTable : TypedDataTable<M_SUPPLIER_CONTACTRow>
        {
            /// <summary>
            /// The key column here is ID rather than NO, which is why the finder is FindByID.
            /// </summary>
            public M_SUPPLIER_CONTACTDataTable() : base("M_SUPPLIER_CONTACT", "ID int*+, M_SUPPLIER_NO int, TITEL string, FIRSTNAME string, NAME string, TELEPHONE string, MOBILEPHONE string, FAX string, EMAIL string, REMARK string") { }
            public M_SUPPLIER_CONTACTRow NewM_SUPPLIER_CONTACTRow() { return (M_SUPPLIER_CONTACTRow)NewRow(); }
            public void AddM_SUPPLIER_CONTACTRow(M_SUPPLIER_CONTACTRow row) { Rows.Add(row); }
            public void RemoveM_SUPPLIER_CONTACTRow(M_SUPPLIER_CONTACTRow row) { Rows.Remove(row); }
            /// <summary>
            /// Returns null when no contact has this ID.
            /// </summary>
            public M_SUPPLIER_CONTACTRow FindByID(int ID) { return FindRow(ID); }
        }

        public class M_SUPPLIER_CONTACTRow : DataRow
        {
            internal M_SUPPLIER_CONTACTRow(DataRowBuilder rb) : base(rb) { }
            public int ID { get { return this.Field<int>("ID"); } set { this["ID"] = value; } }
            public int M_SUPPLIER_NO { get { return this.Field<int>("M_SUPPLIER_NO"); } set { this["M_SUPPLIER_NO"] = value; } }
            public string TITEL { get { return this.Field<string>("TITEL"); } set { this["TITEL"] = value; } }
            public string FIRSTNAME { get { return this.Field<string>("FIRSTNAME"); } set { this["FIRSTNAME"] = value; } }
            public string NAME { get { return this.Field<string>("NAME"); } set { this["NAME"] = value; } }
            public string TELEPHONE { get { return this.Field<string>("TELEPHONE"); } set { this["TELEPHONE"] = value; } }
            public string MOBILEPHONE { get { return this.Field<string>("MOBILEPHONE"); } set { this["MOBILEPHONE"] = value; } }
            public string FAX { get { return this.Field<string>("FAX"); } set { this["FAX"] = value; } }
            public string EMAIL { get { return this.Field<string>("EMAIL"); } set { this["EMAIL"] = value; } }
            public string REMARK { get { return this.Field<string>("REMARK"); } set { this["REMARK"] = value; } }
            /// <summary>
            /// Like the other parent accessors, this one returns null when M_SUPPLIER_NO matches no
            /// supplier row in the set, for example while it still holds its default of 0.
            /// </summary>
            public M_SUPPLIERRow M_SUPPLIERRow { get { return (M_SUPPLIERRow)GetParentRow(Table.ParentRelations["FK_M_SUPPLIER_CONTACT_M_SUPPLIER"]); } set { SetParentRow(value, Table.ParentRelations["FK_M_SUPPLIER_CONTACT_M_SUPPLIER"]); } }
        }

        [Serializable]
        public class M_MATERIALDataTable : TypedDataTable<M_MATERIALRow>
        {
            /// <summary>
            /// VAL and DELIVERY_QUANTITY are double columns and the two dates are DateTime. Every
            /// column except NO gets a default, so a new material starts with type, supplier and
            /// status all set to 0.
            /// </summary>
            public M_MATERIALDataTable() : base("M_MATERIAL", "NO int*+, M_MATERIAL_TYPE_NO int, M_SUPPLIER_NO int, M_STATUS_NO int, TEXT_0 string, TEXT_1 string, TEXT_2 string, VAL double, DELIVERY_QUANTITY double, DELIVERY_DATE date, DELIVERY_CODE string, EXPIRATION_DATE date, CUSTOM_ID1 string, CUSTOM_ID2 string, REMARK string") { }
            public M_MATERIALRow NewM_MATERIALRow() { return (M_MATERIALRow)NewRow(); }
            public void AddM_MATERIALRow(M_MATERIALRow row) { Rows.Add(row); }
            public void RemoveM_MATERIALRow(M_MATERIALRow row) { Rows.Remove(row); }
            public M_MATERIALRow FindByNO(int NO) { return FindRow(NO); }
        }

        public class M_MATERIALRow : DataRow
        {
            internal M_MATERIALRow(DataRowBuilder rb) : base(rb) { }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public int M_MATERIAL_TYPE_NO { get { return this.Field<int>("M_MATERIAL_TYPE_NO"); } set { this["M_MATERIAL_TYPE_NO"] = value; } }
            public int M_SUPPLIER_NO { get { return this.Field<int>("M_SUPPLIER_NO"); } set { this["M_SUPPLIER_NO"] = value; } }
            public int M_STATUS_NO { get { return this.Field<int>("M_STATUS_NO"); } set { this["M_STATUS_NO"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            /// <summary>
            /// On a new row this reads 0 from the column default rather than failing on DBNull.
            /// </summary>
            public double VAL { get { return this.Field<double>("VAL"); } set { this["VAL"] = value; } }
            public double DELIVERY_QUANTITY { get { return this.Field<double>("DELIVERY_QUANTITY"); } set { this["DELIVERY_QUANTITY"] = value; } }
            /// <summary>
            /// A new row starts with the date on which the data set was constructed, because the
            /// constructor reads DateTime.Today only once, for all rows created later.
            /// </summary>
            public DateTime DELIVERY_DATE { get { return this.Field<DateTime>("DELIVERY_DATE"); } set { this["DELIVERY_DATE"] = value; } }
            public string DELIVERY_CODE { get { return this.Field<string>("DELIVERY_CODE"); } set { this["DELIVERY_CODE"] = value; } }
            /// <summary>
            /// This column gets the same construction-day default as DELIVERY_DATE until it is set.
            /// </summary>
            public DateTime EXPIRATION_DATE { get { return this.Field<DateTime>("EXPIRATION_DATE"); } set { this["EXPIRATION_DATE"] = value; } }
            public string CUSTOM_ID1 { get { return this.Field<string>("CUSTOM_ID1"); } set { this["CUSTOM_ID1"] = value; } }
            public string CUSTOM_ID2 { get { return this.Field<string>("CUSTOM_ID2"); } set { this["CUSTOM_ID2"] = value; } }
            public string REMARK { get { return this.Field<string>("REMARK"); } set { this["REMARK"] = value; } }
            /// <summary>
            /// Resolves M_MATERIAL_TYPE_NO against the types through the relation name and returns
            /// null when no type matches.
            /// </summary>
            public M_MATERIAL_TYPERow M_MATERIAL_TYPERow { get { return (M_MATERIAL_TYPERow)GetParentRow(Table.ParentRelations["FK_M_MATERIAL_TYPE_M_MATERIAL"]); } set { SetParentRow(value, Table.ParentRelations["FK_M_MATERIAL_TYPE_M_MATERIAL"]); } }
            /// <summary>
            /// The setter writes the supplier's NO into M_SUPPLIER_NO.
            /// </summary>
            public M_SUPPLIERRow M_SUPPLIERRow { get { return (M_SUPPLIERRow)GetParentRow(Table.ParentRelations["FK_M_MATERIAL_M_SUPPLIER"]); } set { SetParentRow(value, Table.ParentRelations["FK_M_MATERIAL_M_SUPPLIER"]); } }
            /// <summary>
            /// The setter writes the status's NO into M_STATUS_NO; with no constraint, a status row
            /// missing from the set is not reported.
            /// </summary>
            public M_STATUSRow M_STATUSRow { get { return (M_STATUSRow)GetParentRow(Table.ParentRelations["FK_M_MATERIAL_M_STATUS"]); } set { SetParentRow(value, Table.ParentRelations["FK_M_MATERIAL_M_STATUS"]); } }
        }

    }
}
