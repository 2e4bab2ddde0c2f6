/*
 * Builds an XML file from the rows of a loading grid, enriched with data from an OLE DB database.
 * A setup step reads the field list of a configured query and builds a DataSet table from those
 * fields plus fixed extra columns. The same step prepares a StabDaten query template with one
 * numbered placeholder per field. A write step walks up to maxRows grid rows and loads each row's
 * StabDaten record by LosName and StabNr. It fills the template with that record's values to count
 * related bars and find the row's position among them, then overwrites the target file with the
 * table. Setup, through the constructor taking displMode or through GetDisplFields, must run
 * before WriteActualData; until then displMode is 0 and nothing is written.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.OleDb;
using System.Data;
using System.IO;

namespace lorriRen
{
    public class clsLoadingVisu
    {
        /// <summary>
        /// Outcome codes stored as int in InstResult; OK is 1000 so it cannot be mistaken for the
        /// small error codes.
        /// </summary>
        public enum INSTResults
        {
            INST_ERROR = 0,
            /// <summary>
            /// setMode1_LoadingDisplFields starts from this value, so it also stands for a failed
            /// query or a query that returns no fields, not only an empty connection string.
            /// </summary>
            MISSING_DBCFG = 1,
            MODE_NOTIMPLEMENTED = 2,
            OK = 1000
        }

        /// <summary>
        /// OLE DB connection string; an empty value makes setup return MISSING_DBCFG and makes the
        /// write step do nothing.
        /// </summary>
        public string ConStrToProgDB;
        /// <summary>
        /// The only place setup results are reported, since the constructors cannot return a value.
        /// </summary>
        public int InstResult;
        /// <summary>
        /// Separators accepted between file name, root name and row name in a file schema string.
        /// </summary>
        char[] SPLIT_CHARS = { ';', ',', '#' };

        //Additional Column IDs; AL/AI = Attribute Long/Integer
        public enum DISPL_ADDITIONALCOLUMNIDS
        {
            /// <summary>
            /// Positions in DISPL_AdditionalColumns and DISPL_AdditionalColumnsType; the shown code
            /// reads only StabNr, to find the field name kept out of the StabDaten template.
            /// </summary>
            LineNr = 0, //L
            StabNr = 1, //L
            BarRunNr = 2, //L
            BarCounter = 3, //L
            PieceLength = 4, //D
            PieceCounter = 5, //L
            ATT_ACK = 6, //AS
            ATT_BGColor = 7, //AL

            /// <summary>
            /// Equals the number of extra columns.
            /// </summary>
            MAX = 8
        }

        private string appPath;
        private string trgPath;
        private string trgFile;
        private string trgFilePath;
        /// <summary>
        /// 0 until setMode1_LoadingDisplFields sets it to 1; WriteActualData dispatches on this
        /// field.
        /// </summary>
        private int displMode;
        private string queryName;
        private string xmlRootName;
        private string xmlRowName;
        /// <summary>
        /// Upper limit of grid rows written per call; 0 is turned into 10 during setup.
        /// </summary>
        private int maxRows;
        /// <summary>
        /// StabDaten query template with #n# placeholders, built during setup and filled anew for
        /// each grid row.
        /// </summary>
        private string barQuery;
        /// <summary>
        /// Fields of the base query except StabNr, in reader order; their order gives the
        /// placeholder numbers in barQuery.
        /// </summary>
        private Dictionary<string, Type> barFields;
        /// <summary>
        /// Extra columns with their .NET types, taken from the two arrays below.
        /// </summary>
        private Dictionary<string, Type> addFields;
        /// <summary>
        /// Holds one table named xmlRowName; the DataSet name becomes the XML root element on
        /// writing.
        /// </summary>
        private DataSet dataSet;
        /// <summary>
        /// Column names and XML names of the extra columns; the case labels in
        /// WriteDisplData_Mode_1 must match these strings exactly.
        /// </summary>
        private string[] DISPL_AdditionalColumns = { "LineNr", "StabNr", "BarRunNr", "BarCounter", "PieceLengths", "PieceCounter", "Acknowledged", "BGColor" };
        private string[] DISPL_AdditionalColumnsType = { "L", "L", "L", "L", "D", "L", "AS", "AL" };

        /// <summary>
        /// Defaults for the target folder, file name, XML names and base query.
        /// </summary>
        private const string DEF_PATH = "PVCLoading";
        private const string DEF_FILENAME = "PVCLoading.XML";
        private const string DEF_XMLROOTNAME = "PVC-Loading";
        private const string DEF_XMLROWNAME = "LINE";
        private const string DEF_DBBASEQUERY = "SummenBeladungExtern";

    	/// <summary>
    	/// Sets defaults only and never touches displMode, so GetDisplFields must run before
    	/// WriteActualData writes anything. A null path or connection string throws from Trim.
    	/// </summary>
    	public clsLoadingVisu(string applPath, string conString)
        {
            appPath = applPath.Trim();
            ConStrToProgDB = conString.Trim();
            queryName = DEF_DBBASEQUERY;

            trgPath = DEF_PATH;
            trgFile = DEF_FILENAME;
            xmlRootName = DEF_XMLROOTNAME;
            xmlRowName = DEF_XMLROWNAME;

            // E.g. applPath "C:\App" gives "C:\App\PVCLoading\PVCLoading.XML".
            trgFilePath = getTargetPath(appPath, trgPath) + @"\" + trgFile;
            InstResult = (int)INSTResults.OK;
        }
        
        /// <summary>
        /// Like the first constructor, but takes the target folder and file schema from the caller;
        /// setup is still left to GetDisplFields.
        /// </summary>
        public clsLoadingVisu(string applPath, string conString, string trgPathname, string trgFileschema)
        {
            InstResult = (int)INSTResults.INST_ERROR;
            appPath = applPath.Trim();
            ConStrToProgDB = conString.Trim();
            queryName = DEF_DBBASEQUERY;

            trgPath = trgPathname.Trim();
            // Must run before trgFilePath is built, because it sets trgFile.
            setFileSchemaData(trgFileschema);
            trgFilePath = getTargetPath(appPath, trgPath) + @"\" + trgFile;
            InstResult = (int)INSTResults.OK;

        }


            /// <summary>
            /// Also runs setup for the given display mode and reports the outcome in InstResult; a
            /// mode other than 1 gives MODE_NOTIMPLEMENTED and leaves the write step disabled.
            /// </summary>
            public clsLoadingVisu(string applPath, string conString, string trgPathname = "PVCLoading", string trgFileschema = "PVCLoading, PVC-Loading, Line", int displMode = 1, string queryNameDisplFields = "SummenBeladungExtern", int maxRowCount = 10)
        {
            InstResult = (int)INSTResults.INST_ERROR;
            appPath = applPath.Trim();
            ConStrToProgDB = conString.Trim();

            trgPath = trgPathname.Trim();
            setFileSchemaData(trgFileschema);
            trgFilePath = getTargetPath(appPath, trgPath) + @"\" + trgFile;

            try
            {
                // The displMode parameter hides the field here; the field is set to 1 inside
                // setMode1_LoadingDisplFields.
                switch (displMode)
                {
                    case 1:
                        InstResult = setMode1_LoadingDisplFields(queryNameDisplFields, maxRowCount);                        
                        break;
                    default:
                        InstResult = (int)INSTResults.MODE_NOTIMPLEMENTED;
                        break;
                }

            }
            catch (Exception e)
            {

            }
        }

        /// <summary>
        /// Reruns setup, replacing any earlier field lists, template and DataSet.
        /// </summary>
        public bool GetDisplFields(int displMode, string queryNameDisplFields, int maxRowCount = 10)
        {
            bool result = false;
            try
            {
                switch (displMode)
                {
                    case 1:
                        InstResult = setMode1_LoadingDisplFields(queryNameDisplFields, maxRowCount);
                        break;
                    default:
                        InstResult = (int)INSTResults.MODE_NOTIMPLEMENTED;
                        break;

                }
                // Set once the switch completes, whatever InstResult says, so callers must check
                // InstResult for the real outcome.
                result = true;
            }
            catch (Exception e)
            {

            }
            return result;
        }

        /// <summary>
        /// Writes the current grid rows to the XML file; returns false when setup never ran, since
        /// displMode is then 0.
        /// </summary>
        public bool WriteActualData(C1.Win.C1TrueDBGrid.C1TrueDBGrid grid, bool quitFunc = false)
        {
            bool result = false;
            try
            {

                switch (displMode)
                {
                    case 1:
                        result = WriteDisplData_Mode_1(grid, quitFunc);
                        break;
                    default:
                        break;
                }
            }
            catch (Exception e)
            {

            }
            return result;
        }

        /// <summary>
        /// Splits "file, root, row" into the file name, the XML root name and the row name; missing
        /// parts keep their defaults.
        /// </summary>
        void setFileSchemaData(string schemaStr)
        {
            try
            {
                // Defaults are set first so that a null string, which makes Split throw, still
                // leaves usable values.
                trgFile = DEF_FILENAME;
                xmlRootName = DEF_XMLROOTNAME;
                xmlRowName = DEF_XMLROWNAME;
                // E.g. "PVCLoading, PVC-Loading, Line" gives "PVCLoading.XML", root "PVC-Loading"
                // and row "Line".
                string[] Parts = schemaStr.Split(SPLIT_CHARS);
                // Split returns at least one element for any non-null string, so an empty string
                // yields the file name ".XML".
                if (Parts.Count() > 0)
                {

                    trgFile = Parts[0].Trim() + ".XML";
                    if (Parts.Count() > 1)
                    {
                        xmlRootName = Parts[1].Trim();
                        if (Parts.Count() > 2)
                            xmlRowName = Parts[2].Trim();
                    }
                }
            }
            catch (Exception e)
            {

            }
        }

        /// <summary>
        /// Runs the base query only to read its schema (no row is read), then builds the extra and
        /// bar field lists, the DataSet table and the StabDaten template. Returns OK, or
        /// MISSING_DBCFG on any failure.
        /// </summary>
        private int setMode1_LoadingDisplFields(string qName, int maxRowCount)
        {
            int retValue = (int)INSTResults.MISSING_DBCFG;

            OleDbConnection dbConn = new OleDbConnection();
            OleDbCommand dbCmd = new OleDbCommand();
            OleDbDataReader dbReader = null;
            int i;
           DataTable tb;
            DataColumn col;

            try
            {
                if (ConStrToProgDB.Length > 0)
                {

                    //Clear last Barfields
                    barFields = new Dictionary<string, Type>();
                    // Fresh dictionaries are made before the query runs, so a failed setup leaves
                    // barFields empty and WriteDisplData_Mode_1 then skips its work.
                    addFields = new Dictionary<string, Type>();

                    if (qName == null || qName.Trim().Length == 0)
                        qName = DEF_DBBASEQUERY;

                    if (xmlRootName == null || xmlRootName.Length == 0)
                        xmlRootName = DEF_XMLROOTNAME;

                    if (xmlRowName == null || xmlRowName.Length == 0)
                        xmlRowName = DEF_XMLROWNAME;

                    // Only 0 is replaced; a negative count makes the write loop handle no rows.
                    if (maxRowCount == 0)
                        maxRowCount = 10;

                    queryName = qName;
                    // Set before any database access, so displMode is 1 even when the rest of
                    // setup fails.
                    displMode = 1;  //Is mode 1
                    maxRows = maxRowCount;

                    dbConn.ConnectionString = ConStrToProgDB;
                    dbConn.Open();

                    dbCmd.Connection = dbConn;
                    // The query or table name is put into the SQL text as given.
                    dbCmd.CommandText = @"SELECT * FROM " + queryName;

                    try
                    {
                        dbReader = dbCmd.ExecuteReader();
                        // These names become the XML root and row element names on writing.
                        dataSet = new DataSet(xmlRootName);
                        tb = new DataTable(xmlRowName);


                        // With no fields, retValue stays MISSING_DBCFG and no table is added.
                        if (dbReader.FieldCount > 0)
                        {

                            i = 0;
                            foreach (string key in DISPL_AdditionalColumns)
                            {

                                // i keeps the name array and the type-code array in step.
                                string FieldType = DISPL_AdditionalColumnsType[i];

                                // The H codes are accepted too; a code matching none of the groups
                                // adds no entry.
                                if (string.Compare(FieldType, "L", true) == 0 || string.Compare(FieldType, "AL", true) == 0 || string.Compare(FieldType, "HL", true) == 0)
                                    addFields.Add(DISPL_AdditionalColumns[i], typeof(long));
                                else if (string.Compare(FieldType, "D", true) == 0 || string.Compare(FieldType, "AD", true) == 0 || string.Compare(FieldType, "HD", true) == 0)
                                    addFields.Add(DISPL_AdditionalColumns[i], typeof(double));
                                else if (string.Compare(FieldType, "S", true) == 0 || string.Compare(FieldType, "AS", true) == 0 || string.Compare(FieldType, "HS", true) == 0)
                                    addFields.Add(DISPL_AdditionalColumns[i], typeof(string));
                                else if (string.Compare(FieldType, "I", true) == 0 || string.Compare(FieldType, "AI", true) == 0 || string.Compare(FieldType, "HI", true) == 0)
                                    addFields.Add(DISPL_AdditionalColumns[i], typeof(int));


                                i++;
                            }

                            i = 0;
                            // Pairs each entry with the type code at the same position by i. This
                            // relies on the dictionary enumerating in insertion order, as it does
                            // when entries are only added, and on every code in the array having
                            // produced an entry.
                            foreach (KeyValuePair<string, Type> field in addFields)
                            {
                                col = new DataColumn(field.Key, field.Value);
                                tb.Columns.Add(col);

                                string FieldType = DISPL_AdditionalColumnsType[i];
                                // Acknowledged and BGColor thus become attributes of each row
                                // element; the other columns are written as child elements.
                                if (string.Compare(FieldType, "AL", true) == 0 || string.Compare(FieldType, "AI", true) == 0 || string.Compare(FieldType, "AD", true) == 0 || string.Compare(FieldType, "AS", true) == 0)
                                    tb.Columns[field.Key].ColumnMapping = System.Data.MappingType.Attribute;
                                else if (string.Compare(FieldType, "AL", true) == 0 || string.Compare(FieldType, "AI", true) == 0 || string.Compare(FieldType, "AD", true) == 0 || string.Compare(FieldType, "AS", true) == 0)
                                    tb.Columns[field.Key].ColumnMapping = System.Data.MappingType.Hidden;

                                i++;
                            }



                            // "1=1" lets every later condition start with "AND", so any of them
                            // can be cut out on its own.
                            barQuery = @"SELECT * FROM StabDaten WHERE (1=1 ";

                            i = 0;
                            // Builds a parameter template for StabDaten with one placeholder per
                            // field of the base query, StabNr excepted. Placeholders are numbered
                            // in field order, e.g. LosName, Farbe, StabNr gives "1=1 AND LosName='#0#'
                            // AND Farbe=#1#", so the numbers match the barFields order used when they
                            // are filled in, and each condition, the first too, can be cut out.
                            for (int index = 0; index <= dbReader.FieldCount - 1; index++)
                            {
                                //Exclude StabNr as in addfields
                                if (string.Compare(dbReader.GetName(index).ToLower(), DISPL_AdditionalColumns[(int)DISPL_ADDITIONALCOLUMNIDS.StabNr].ToLower(), true) != 0)
                                {
                                    barQuery += @"AND ";

                                    barQuery += dbReader.GetName(index);
                                    // String fields get quotes around the placeholder, so values
                                    // are put in without adding quotes later.
                                    if (dbReader.GetFieldType(index) == typeof(string))
                                        barQuery += @"='#" + i.ToString() + @"#' ";
                                    else
                                        barQuery += @"=#" + i.ToString() + @"# ";

                                    // A base-query field named like an extra column makes
                                    // Columns.Add throw a duplicate-name error, which leaves
                                    // retValue at MISSING_DBCFG; this is why StabNr, itself an
                                    // extra column, is skipped.
                                    barFields.Add(dbReader.GetName(index), dbReader.GetFieldType(index));
                                    col = new DataColumn(dbReader.GetName(index), dbReader.GetFieldType(index));
                                    tb.Columns.Add(col);
                                    i++;
                                }

                            }
                            // The ORDER BY sets the order in which matching bars are counted for
                            // BarRunNr.
                            barQuery += @") ORDER BY StabDaten.ID;";


                            // The table joins the DataSet only once all columns exist; an earlier
                            // failure leaves a DataSet without it.
                            dataSet.Tables.Add(tb);

                            queryName = qName;
                            retValue = (int)INSTResults.OK;
                        }
                    }
                    catch (Exception ee)
                    {
                    }
                    finally
                    {
                        // Runs whether or not the inner block failed; errors inside it are
                        // swallowed and show only as MISSING_DBCFG.
                        if (dbReader != null) dbReader.Close();
                        if (dbConn != null) dbConn.Close();
                    }
                }

            }
            catch (Exception e)
            {

                // Reached mainly when the connection cannot be opened; the tag in the message
                // marks where it came from.
                Microsoft.VisualBasic.Interaction.MsgBox(e.Message + " <L_Visu:10>", Microsoft.VisualBasic.MsgBoxStyle.OkOnly);
            }
            return retValue;
        }

        /// <summary>
        /// For each grid row up to maxRows, loads its StabDaten record and fills barQuery from it.
        /// It counts the matching bars and adds a row with bar and extra fields. Last, it
        /// overwrites the XML file with the rebuilt table.
        /// </summary>
        private bool WriteDisplData_Mode_1(C1.Win.C1TrueDBGrid.C1TrueDBGrid gridLoading, bool quittedRows)
        {
            bool result = false;
            OleDbConnection dbConn = new OleDbConnection();
            OleDbCommand dbCmd = new OleDbCommand();
            OleDbDataReader dbReader = null;

            string loadQuery, curQuery;
            int index = 0;
            DataRow row;
            int i;
            long cntLines;
            long curLinesNr;
            bool hasBarIn;
            hasBarIn = false;

            result = false;

            try
            {
                // Empty barFields means setup did not finish, so nothing is written and false is
                // returned.
                if (ConStrToProgDB.Length > 0 && barFields.Count > 0)
                {
                    dbConn.ConnectionString = ConStrToProgDB;
                    dbConn.Open();

                    dbCmd.Connection = dbConn;

                    loadQuery = @"SELECT * FROM StabDaten WHERE (LosName='#L#' And StabNr=#S#);";

                    //Clear Dataset Table
                    dataSet.Tables[xmlRowName].Clear();
                    // Ends early through index = maxRows once the grid has no more rows.
                    while (index < maxRows)
                    {

                        if (gridLoading.RowCount > index)
                        {
                            string curStabNr = gridLoading.Columns["StabNr"].CellText(index);
                            // A non-numeric cell becomes NULL, so the query finds no record and
                            // that grid row is skipped.
                            if (!Microsoft.VisualBasic.Information.IsNumeric(curStabNr))
                                curStabNr = "NULL";
                            // Quotes in LosName are doubled so the value stays inside the SQL
                            // string.
                            curQuery = loadQuery.Replace("#L#", (gridLoading.Columns["LosName"].CellText(index) ?? "").Replace("'", "''"));
                            curQuery = curQuery.Replace("#S#", curStabNr);
                            dbCmd.CommandText = curQuery;

                            try
                            {
                                dbReader = dbCmd.ExecuteReader();

                                row = dataSet.Tables[xmlRowName].NewRow();

                                i = 0;

                                // The result of Read is not checked; with no record, reading a
                                // field throws and the catch below skips this grid row.
                                dbReader.Read();
                                foreach (KeyValuePair<string, Type> field in barFields)
                                {
                                    // Copies every bar field from the StabDaten record into the
                                    // new row.
                                    row[field.Key] = dbReader[field.Key];
                                }


                                //Now set the queryString Value to the Value of db
                                dbCmd.CommandText = barQuery;
                                // Fills the template placeholder by placeholder, in the same order
                                // the numbers were given out in setup.
                                i = 0;
                                foreach (KeyValuePair<string, Type> field in barFields)
                                {
                                    string curVarName = @"#" + i.ToString() + @"#";
                                    // A null or empty value removes its whole condition, so the
                                    // count does not filter on that field.
                                    if (Microsoft.VisualBasic.Information.IsDBNull(dbReader[field.Key]) || dbReader[field.Key].ToString().Length == 0)
                                    {
                                        //Remove the From Query

                                        if (field.Value == typeof(string))
                                        {
                                            // Builds the exact text the template holds for this
                                            // condition so it can be cut out, leaving the filter
                                            // open for empty or null values.
                                            curVarName = @"AND " + field.Key + @"='" + curVarName + @"'";
                                            // Replaces the copied DBNull so the XML gets an empty
                                            // element.
                                            row[field.Key] = "";
                                        }
                                        else
                                        {
                                            // E.g. "AND Farbe=#1#" is cut out, leaving "(1=1 AND
                                            // LosName='A''B'  ) ORDER BY StabDaten.ID;".
                                            curVarName = @"AND " + field.Key + @"=" + curVarName;
                                            // Numeric bar fields without a value are written as 0.
                                            row[field.Key] = 0;
                                        }

                                        try
                                        {
                                            dbCmd.CommandText = dbCmd.CommandText.Replace(curVarName, "");
                                        }
                                        catch (Exception eee)
                                        { }

                                    }
                                    else
                                    {
                                        try
                                        {
                                            string curValue = dbReader[field.Key].ToString();
                                            if (field.Value == typeof(string))
                                                curValue = curValue.Replace("'", "''");
                                            // E.g. LosName "A'B" turns "LosName='#0#'" into
                                            // "LosName='A''B'".
                                            dbCmd.CommandText = dbCmd.CommandText.Replace(curVarName, curValue);
                                        }
                                        catch (Exception ex)
                                        {
                                        }
                                    }
                                    i++;
                                }

                                hasBarIn = false;
                                // Only when quitted rows are asked for does a non-empty BarInput
                                // mark the row as acknowledged; a missing BarInput column is
                                // ignored.
                                if (quittedRows)
                                {
                                    try
                                    {
                                        if ((dbReader["BarInput"].ToString().Length > 0))
                                            hasBarIn = true;
                                    }
                                    catch { };
                                }


                                // Closed before the filled template runs on the same command.
                                dbReader.Close();

                                try
                                {
                                    dbReader = dbCmd.ExecuteReader();

                                    cntLines = 0;
                                    curLinesNr = 0;

                                    // E.g. matches with StabNr 5, 7 and 9 and grid StabNr 7 give
                                    // BarCounter 3 and BarRunNr 2; with no match BarRunNr stays 0.
                                    while (dbReader.Read())
                                    {
                                        cntLines++;
                                        // Compares the record value with the cell text using
                                        // Visual Basic equality with text comparison; only the
                                        // first match counts.
                                        if (curLinesNr == 0 && Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectEqual(dbReader["StabNr"], gridLoading.Columns["StabNr"].CellText(index), true))
                                            curLinesNr = cntLines;
                                    }
                                    dbReader.Close();

                                    //Now Set the Additional Fields:
                                    foreach (KeyValuePair<string, Type> field in addFields)
                                    {
                                        switch (field.Key)
                                        {
                                            case "LineNr":
                                                // Line numbers start at 1 for the first grid row.
                                                row[field.Key] = index + 1;
                                                break;
                                            case "StabNr":
                                                {
                                                    try
                                                    {
                                                        // The cell text is put into a long column; a value
                                                        // that cannot be converted throws, and the empty
                                                        // catch leaves the column null.
                                                        row[field.Key] = gridLoading.Columns["StabNr"].CellText(index);
                                                    }
                                                    catch { };
                                                    break;
                                                }
                                            case "BarRunNr":
                                                row[field.Key] = curLinesNr;
                                                break;
                                            case "BarCounter":
                                                row[field.Key] = cntLines;
                                                break;

                                            case "PieceLengths":
                                                {
                                                    try
                                                    {
                                                        // Grid column Teilelaenge feeds the double column
                                                        // PieceLengths in the same way.
                                                        row[field.Key] = gridLoading.Columns["Teilelaenge"].CellText(index);
                                                    }
                                                    catch { };
                                                    break;
                                                }
                                            case "PieceCounter":
                                                {
                                                    try
                                                    {
                                                        // Grid column TeileZahl feeds PieceCounter.
                                                        row[field.Key] = gridLoading.Columns["TeileZahl"].CellText(index);
                                                    }
                                                    catch { };
                                                    break;
                                                }
                                            case "Acknowledged":
                                                // Without BarInput the attribute stays null and
                                                // WriteXml leaves it out.
                                                if (hasBarIn)
                                                    row[field.Key] = "1";
                                                break;
                                            case "BGColor":
                                                // BGColor is never filled here and so stays null.
                                                break;
                                        }
                                    }
                                    // The row is added only if every step above succeeded; any
                                    // failure drops it silently.
                                    dataSet.Tables[xmlRowName].Rows.Add(row);
                                }
                                catch (Exception ex)
                                {
                                }

                            }
                            catch (Exception ee)
                            {
                                // Closes a reader left open by the failure, so the next grid row
                                // can run its own query.
                                if (dbReader != null && !dbReader.IsClosed) dbReader.Close();
                            }
                        }
                        else
                        {
                            // Combined with the increment below, this leaves the loop once the
                            // grid runs out of rows.
                            index = maxRows;
                        }
                        index++;
                    }

                    //Save to xml (overwrite)
                    dataSet.WriteXml(trgFilePath);

                    dbConn.Close();

                    // True even when grid rows were skipped; only errors outside the per-row
                    // blocks, such as a failed file write, give false and a message box.
                    result = true;

                }
            }
            catch (Exception e)
            {
                // Same handling as in setup, with its own tag in the message.
                Microsoft.VisualBasic.Interaction.MsgBox(e.Message + " <L_Visu:11>", Microsoft.VisualBasic.MsgBoxStyle.OkOnly);
            }

            return result;
        }



        /// <summary>
        /// Gives the target folder, creating it if needed. A relative folder is placed under
        /// applPath; any failure gives "", which makes trgFilePath a backslash followed by the file
        /// name.
        /// </summary>
        private string getTargetPath(string applPath, string trgFolder)
        {
            string result;
            try
            {
                string tmpPath;
                DriveInfo testDrv;

                try
                {
                    tmpPath = trgFolder;
                    // E.g. "PVCLoading" becomes "C:\App\PVCLoading", while "D:\Out" is kept as it
                    // is.
                    if (!Path.IsPathRooted(tmpPath))
                        tmpPath = applPath + @"\" + trgFolder;

                    // Used as a check only; if DriveInfo rejects the path, the catch falls back to
                    // placing the folder under applPath.
                    testDrv = new DriveInfo(tmpPath);
                }
                catch (Exception ee)
                {
                    // If DriveInfo also rejects this path, the outer catch returns "".
                    tmpPath = applPath + @"\" + trgFolder;
                    testDrv = new DriveInfo(tmpPath);
                }
                result = tmpPath;
                // Created here so WriteXml later finds the folder.
                if (!System.IO.Directory.Exists(tmpPath))
                    System.IO.Directory.CreateDirectory(tmpPath);

            }
            catch (Exception e)
            {
                // Also covers a failed CreateDirectory, for instance a folder that cannot be
                // created.
                result = "";
            }
            return result;
        
        }
    }
}
