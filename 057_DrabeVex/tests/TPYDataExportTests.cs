/*
 * Exercises TPYDataExport, TPYPropertyList and TPYTreeView against a copy of sample.tpy taken from
 * the test output folder. xUnit builds a new instance for each test, so the constructor gives
 * every test its own temporary folder holding the copy as plc.tpy, and Dispose removes that folder
 * afterwards. Most tests load the file through Load and then check what the export writes: the XML
 * file per datatype at basePath\<datatype>\<datatype>.xml, or the .tpe file that
 * GenerateMessageTask puts beside the tpy. GenerateMessageTask is run once after WriteXmlData and
 * once with no XML written before it.
 */
using System;
using System.IO;
using System.Xml;
using DrabeVex;
using Xunit;
using System.Windows.Forms;

public class TPYDataExportTests : IDisposable
{
    private readonly string _dir;
    private readonly string _tpy;

    public TPYDataExportTests()
    {
        // A GUID in the folder name keeps tests that run at the same time from sharing or deleting
        // each other's files.
        _dir = Path.Combine(Path.GetTempPath(), "drabevex_" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(_dir);
        _tpy = Path.Combine(_dir, "plc.tpy");
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.tpy"), _tpy);
    }

    public void Dispose()
    {
        // Any error is swallowed, so a folder that cannot be removed does not turn a passed test
        // into a failure.
        try { Directory.Delete(_dir, true); } catch { }
    }

    private TPYDataExport Load()
    {
        TPYDataExport expo = new TPYDataExport();
        expo.LoadTPYData(_tpy);
        return expo;
    }

    [Fact]
    public void LoadAndExtractDatatypes_ListsEachDatatypeOnce()
    {
        // The result is one comma-joined string with no spaces, so both the set of datatypes and
        // their order MDATA, MSG are fixed by this assert.
        Assert.Equal("MDATA,MSG", Load().ExtractDatatypes());
    }

    [Fact]
    public void WriteXmlData_WritesOneFilePerDatatype()
    {
        string basePath = Path.Combine(_dir, "xml");
        // The comma list picks the datatypes to write, and each one gets a folder and a file of
        // its own name under basePath.
        Load().WriteXmlData("MDATA,MSG", basePath, true, true);

        XmlDocument mdata = new XmlDocument();
        mdata.Load(basePath + @"\MDATA\MDATA.xml");
        Assert.NotNull(mdata.SelectSingleNode("/dataentry/MAIN/Axis1"));
        Assert.Null(mdata.SelectSingleNode("//nCount"));

        XmlDocument msg = new XmlDocument();
        msg.Load(basePath + @"\MSG\MSG.xml");
        XmlNode alarm = msg.SelectSingleNode("/dataentry/MAIN/bAlarm");
        Assert.NotNull(alarm);
        Assert.NotNull(alarm.Attributes["MSGID"]);
    }

    [Fact]
    public void GenerateMessageTask_WritesCollectorForEachMessage()
    {
        string basePath = Path.Combine(_dir, "xml");
        TPYDataExport expo = Load();
        // Only MSG is written, into the same basePath that GenerateMessageTask is given next.
        expo.WriteXmlData("MSG", basePath, true, true);
        expo.GenerateMessageTask(_tpy, basePath, 10);

        XmlDocument tpe = new XmlDocument();
        tpe.Load(Path.Combine(_dir, "plc.tpe"));
        string st = tpe.SelectSingleNode("//ST").InnerText;
        Assert.Contains("MAIN.bAlarm = TRUE THEN", st);
        // A count of 10 gives the array bounds 0..9 in the global declarations.
        Assert.Contains("ARRAY[0..9] OF UDINT", tpe.SelectSingleNode("//GlobalWorksheet/Interface").InnerText);
    }

    [Fact]
    public void PropertyList_MatchesOnlyEqualNameAndValue()
    {
        XmlDocument doc = new XmlDocument();
        doc.LoadXml("<Properties><Property><Name>DATATYPE</Name><Value>MDATA</Value></Property></Properties>");
        // Both halves must match: (DATATYPE:CDATA) fails on the value and (AREA:MDATA) on the
        // name, even though the other half is equal in each case.
        Assert.True(new TPYPropertyList("(DATATYPE:MDATA)").ContainedInPropertyTree(doc.DocumentElement));
        Assert.False(new TPYPropertyList("(DATATYPE:CDATA)").ContainedInPropertyTree(doc.DocumentElement));
        Assert.False(new TPYPropertyList("(AREA:MDATA)").ContainedInPropertyTree(doc.DocumentElement));
    }

    [Fact]
    public void TreeView_LoadsSymbolsOfTheFile()
    {
        using (TPYTreeView tree = new TPYTreeView())
        {
            // The tree names the project after the text between the last backslash and the dot.
            tree.LoadXmlData(_dir + @"\plc.tpy");
            Assert.Equal(3, tree.ImageList.Images.Count);
            TreeNode root = tree.Nodes[0];
            Assert.Equal("plc", root.Text);
            Assert.NotNull(root.Nodes["Symbols"].Nodes["MAIN"]);

            // A reload reads the file again through TPYSymbolTree.LoadTPYFile(string).
            tree.ReloadTPYFiles();
            Assert.Equal("plc", tree.Nodes[0].Text);
            // After the reload, MAIN sits directly under the root instead of under a Symbols node.
            Assert.NotNull(tree.Nodes[0].Nodes["MAIN"]);
        }
    }

    [Fact]
    public void GenerateMessageTask_KeepsAnUpperCaseTpy()
    {
        string tpy = Path.Combine(_dir, "PLC.TPY");
        File.Move(_tpy, tpy);
        TPYDataExport expo = new TPYDataExport();
        expo.LoadTPYData(tpy);
        // No WriteXmlData comes first here, so the task is built straight from the loaded tpy.
        expo.GenerateMessageTask(tpy, Path.Combine(_dir, "xml"), 10);
        // The .tpe keeps the upper-case PLC of the tpy's name but has a lower-case extension.
        Assert.True(File.Exists(Path.Combine(_dir, "PLC.tpe")));
        // The tpy must come out with exactly the text of the sample it was copied from.
        Assert.Equal(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.tpy")), File.ReadAllText(tpy));
    }

    [Fact]
    public void WriteXmlData_ExpandsATwoDimensionalArrayOfASimpleType()
    {
        // The file is replaced with a single MDATA symbol whose type is a two-dimensional INT
        // array; its two ArrayInfo entries give 2 and 3 elements.
        File.WriteAllText(_tpy, "<PlcProjectInfo><DataTypes><DataType><Name Decoration=\"2#1\">ARRAY [0..1,0..2] OF INT</Name><BitSize>96</BitSize><Type>INT</Type>" +
            "<ArrayInfo><LBound>0</LBound><Elements>2</Elements></ArrayInfo><ArrayInfo><LBound>0</LBound><Elements>3</Elements></ArrayInfo></DataType></DataTypes>" +
            "<Symbols><Symbol><Name>MAIN.aGrid</Name><Type Decoration=\"2#1\">ARRAY [0..1,0..2] OF INT</Type><IGroup>16448</IGroup><IOffset>0</IOffset><BitSize>96</BitSize>" +
            "<Properties><Property><Name>DATATYPE</Name><Value>MDATA</Value></Property></Properties></Symbol></Symbols></PlcProjectInfo>");
        string basePath = Path.Combine(_dir, "xml");
        Load().WriteXmlData("MDATA", basePath, true, true);
        XmlDocument mdata = new XmlDocument();
        mdata.Load(basePath + @"\MDATA\MDATA.xml");
        // Two times three elements give six aGrid nodes; 96 bits over 6 elements is 16 bits, so
        // each one is an INT of length 2.
        Assert.Equal(6, mdata.SelectNodes("//aGrid[@VARTYPE='INT'][@VARLENGTH='2']").Count);
    }
}
