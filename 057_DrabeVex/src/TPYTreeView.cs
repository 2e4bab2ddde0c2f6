/*
 * Shows the symbols of one or more TPY files as a WinForms tree and turns the node under the mouse
 * into drag-and-drop text. LoadXmlData only registers a file and its TPYTreeViewEntry; nothing is
 * drawn until ReloadTPYFiles rebuilds every registered file through ReadXmlData. Nodes with
 * children get a "dummy" placeholder, which BeforeExpand swaps for real children through the entry
 * of that node's file. A click selects the entry whose project name matches the clicked root.
 * GetDragDropString then uses that entry together with the hovered node.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Resources;
using System.Drawing;

namespace DrabeVex
{
    public class TPYTreeView : TreeView
    {
        private List<TPYSymbolTree> _symbolTrees = new List<TPYSymbolTree>();

        private TreeNode _mouseOverNode = null;
        private ArrayList _fileNameList;
        private Hashtable _treeViewEntries;
        private TPYTreeViewEntry _selectedEntry = null;

        public TPYTreeView()
        {
            ShowNodeToolTips = true;
            _fileNameList = new ArrayList();
            _treeViewEntries = new Hashtable();

            NodeMouseHover += new TreeNodeMouseHoverEventHandler(XmlTreeView_NodeMouseHover);
            MouseDown += new MouseEventHandler(XmlTreeView_MouseDown);
            BeforeExpand += new TreeViewCancelEventHandler(TPYTreeView_BeforeExpand);
            NodeMouseClick += new TreeNodeMouseClickEventHandler(TPYTreeView_NodeMouseClick);

            this.ImageList = new ImageList();

            // Image indices follow insertion order: 0 symbol, 1 PLC logo (used by the file root
            // nodes), 2 type.
            this.ImageList.Images.Add(ResourceTPYDll.SymbolImage);
            this.ImageList.Images.Add(ResourceTPYDll.PlcLogo);
            this.ImageList.Images.Add(ResourceTPYDll.TypeImage);
        }

        private void addChildNodes(TPYSymbolTreeNode node, TreeNode treeNode)
        {
            TreeNode newNode = null;

            foreach (TPYSymbolTreeNode subNode in node.SubSymbolList)
            {
                newNode = treeNode.Nodes.Add(subNode.Name, subNode.Name);
                // Simple nodes get no tooltip; complex ones show their type, size in bytes and,
                // when present, the comment.
                if (!subNode.IsSimple)  // subnode is a complex structure, calculate Tooltip Text
                {
                    string tooltip = null;
                    if (subNode.Comment != null)
                        tooltip = "Type: " + subNode.Type + "\r\nSize: " + subNode.Size + " Byte(s)" + "\r\nComment: " + subNode.Comment;
                    else
                        tooltip = "Type: " + subNode.Type + "\r\nSize: " + subNode.Size + " Byte(s)";

                    newNode.ToolTipText = tooltip;
                }

                // The placeholder makes the node expandable without building its children yet.
                if (subNode.HasSubSymbols)
                    newNode.Nodes.Add("dummy");
            }
        }

        /// <summary>
        /// Strips the file root and the first-level node from the path, then joins the rest with
        /// dots inside quotes: "Machine\A\B\C" gives "B.C". A first-level node yields null. A
        /// leading VAR_GLOBAL leaves its separator behind, so "VAR_GLOBAL\x" becomes ".x".
        /// </summary>
        public string createSymbolName(TreeNode symbolNode)
        {
            string rootnode = null;
            string res = null;
            TreeNode tmpNode = null;

            TreeNode node = symbolNode;
            // The loop stops with tmpNode on the ancestor at level 1, the direct child of the file
            // root.
            do
            {
                tmpNode = node;
                node = node.Parent;
            } while (node.Level > 0);

            if (tmpNode == symbolNode)  // symbol is tagfile
                return null;

            rootnode = tmpNode.FullPath;
            res = symbolNode.FullPath.Substring(rootnode.Length + 1);
            if (res.StartsWith("VAR_GLOBAL"))
                res = res.Substring(10);

            return "\"" + res.Replace(this.PathSeparator, ".") + "\"";
        }

        public string GetDragDropString()
        {
            // The result needs both a clicked entry and a hovered node. The hovered node decides
            // it: type nodes give a C# type declaration and symbol nodes give a quoted symbol
            // name.
            if (_selectedEntry != null)
            {
                if (_selectedEntry.IsTypeTreeNode(_mouseOverNode))
                    return _selectedEntry.getCSTypeDeclaration(_mouseOverNode);

                if (_selectedEntry.IsSymbolTreeNode(_mouseOverNode))
                    return createSymbolName(_mouseOverNode);
            }
                
            return null;

        }

        public TPYSymbolTreeNode GetTPYNode(string symbolName)
        {
            foreach (TPYSymbolTree tree in _symbolTrees)
            {
                TPYSymbolTreeNode found = tree.GetSymbol(symbolName);
                if (found != null)
                    return found;
            }
            return null;
        }

        public void LoadXmlData(string fileName)
        {
            _fileNameList.Add(fileName);
            // The file name is the Hashtable key, the same key ReadXmlData gives the root node. A
            // name that is already registered makes Hashtable.Add throw.
            _treeViewEntries.Add(fileName, new TPYTreeViewEntry(fileName, this));
        }

        private void ReadXmlData(string fileName)
        {
            int lastDot = fileName.LastIndexOf('.');
            int lastSlash = fileName.LastIndexOf('\\');
            
            // Takes the text between the last backslash and the last dot: "C:\plc\Machine.tpy"
            // gives "Machine".
            string projectName = fileName.Substring(lastSlash + 1, lastDot - (lastSlash + 1));
            // The root's key is the full file name, which BeforeExpand looks up; its text is the
            // project name, which the click handler compares.
            TreeNode rootNode = Nodes.Add(fileName, projectName, 1, 1);

            // Each file's tree is kept, so GetTPYNode looks in all files, the file read last first.
            TPYSymbolTree symbolTree = new TPYSymbolTree();
            symbolTree.LoadTPYFile(fileName);
            _symbolTrees.Insert(0, symbolTree);

            TreeNode newNode = null;

            foreach (TPYSymbolTreeNode node in symbolTree.SymbolList)
            {
                newNode = rootNode.Nodes.Add(node.Name, node.Name);
                if (!node.IsSimple)  // node is a complex structure, calculate Tooltip Text
                {
                    string tooltip = null;
                    if (node.Comment != null)
                        tooltip = "Type: " + node.Type + "\r\nSize: " + node.Size + " Byte(s)" + "\r\nComment: " + node.Comment;
                    else
                        tooltip = "Type: " + node.Type + "\r\nSize: " + node.Size + " Byte(s)";

                    newNode.ToolTipText = tooltip;
                }
                addChildNodes(node, newNode);
            }
        }

        public void ReloadTPYFiles()
        {
            // Nodes and trees are both rebuilt, so GetTPYNode sees only the files read in this
            // pass.
            Nodes.Clear();
            _symbolTrees.Clear();

            foreach (string filename in _fileNameList)
            {
                ReadXmlData(filename);
            }

        }
        /// <summary>
        /// Takes the file out of the list used by the next reload and its entry out of
        /// _treeViewEntries.
        /// </summary>
        public void RemoveTPYFile(string filename)
        {
            _fileNameList.Remove(filename);
            _treeViewEntries.Remove(filename);
        }
        private void TPYTreeView_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            TreeNode node = e.Node;
            // Loads children only while the single placeholder is still there, so each node is
            // filled once. This uses the entry of the file the expanded node belongs to.
            if ((node.Nodes.Count == 1) && (node.Nodes[0].Text.Equals("dummy")))
            {
                TreeNode root = node;
                while (root.Parent != null)
                    root = root.Parent;
                TPYTreeViewEntry entry = _treeViewEntries[root.Name] as TPYTreeViewEntry;
                if (entry != null)
                    entry.AddSubSymbols(node);
            }
        }
        private void TPYTreeView_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            string fullPath = e.Node.FullPath;
            // The first path part is the root's text, the project name; this relies on the
            // backslash PathSeparator. If no entry matches, the previous selection stays.
            string[] nodePathArray = fullPath.Split('\\');

            foreach (TPYTreeViewEntry entry in _treeViewEntries.Values)
            {
                if (entry.ProjectName == nodePathArray[0])
                {
                    _selectedEntry = entry;
                    break;
                }
            }
        }
        private void XmlTreeView_MouseDown(object sender, MouseEventArgs e)
        {
            // Pressing the mouse selects the node recorded by the last hover event.
            if (_mouseOverNode != null)
                SelectedNode = _mouseOverNode;
        }
        private void XmlTreeView_NodeMouseHover(object sender, TreeNodeMouseHoverEventArgs e)
        {
            TreeNode node = e.Node;
            this._mouseOverNode = node;
        }
    }
}
