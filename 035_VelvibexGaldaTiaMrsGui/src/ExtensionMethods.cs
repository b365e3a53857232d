/*
 * Turns arrays of DataRow objects, read through their "name", "datatype" and "refreshintv"
 * columns, into plain strings, VarInfo objects or WinForms TreeNodes. Group rows become expandable
 * nodes with a placeholder child. Variable rows become leaf nodes that carry a VarInfo in their
 * Tag. ContainsVarName checks a node collection for a name. Every converter keeps row order and
 * returns an array the same length as its input.
 */
using System;
using System.Windows.Forms;
using System.Data;

namespace Velvibex.GaldaTia.Mrs.Gui
{
    static class ExtensionMethods
    {
        /// <summary>
        /// Copies each row's "name" into a same-length array; an empty input gives an empty array.
        /// </summary>
        internal static string[] GroupsToStringArray(this DataRow[] dataRows)
        {
            string[] result = new string[dataRows.Length];

            for (int j = 0; j < result.Length; j++)
            {
                result[j] = (string)dataRows[j]["name"];
            }

            return result;
        }

        internal static VarInfo[] VariablesToVarInfoArray(this DataRow[] dataRows)
        {
            VarInfo[] result = new VarInfo[dataRows.Length];

            for (int j = 0; j < result.Length; j++)
            {
                Type type;
                // Codes "0" and "1" both map to int and "2" maps to double; any other code, such
                // as "3", throws before a VarInfo is built.
                switch ((string)dataRows[j]["datatype"])
                {
                    case "0":
                    case "1":
                        type = typeof(int);
                        break;

                    case "2":
                        type = typeof(double);
                        break;

                    default:
                        throw new ArgumentException("Unsupported data type: " + dataRows[j]["datatype"]);
                }

                // Int32.Parse turns a refreshintv of "500" into 500, and a non-numeric string
                // throws.
                result[j] = new VarInfo((string)dataRows[j]["name"], type, Int32.Parse((string)dataRows[j]["refreshintv"]));
            }

            return result;
        }

        internal static TreeNode[] GroupsToTreeNodeArray(this DataRow[] dataRows)
        {
            TreeNode[] result = new TreeNode[dataRows.Length];

            for (int j = 0; j < result.Length; j++)
            {
                result[j] = new TreeNode((string)dataRows[j]["name"]);
                result[j].Tag = false;
                // The empty child makes the TreeView draw an expand marker, even though the
                // group's real children are not added here.
                result[j].Nodes.Add("");
            }

            return result;
        }

        internal static TreeNode[] VariablesToTreeNodeArray(this DataRow[] dataRows)
        {
            TreeNode[] result = new TreeNode[dataRows.Length];

            for (int j = 0; j < result.Length; j++)
            {
                Type type;
                switch ((string)dataRows[j]["datatype"])
                {
                    case "0":
                    case "1":
                        type = typeof(int);
                        break;

                    case "2":
                        type = typeof(double);
                        break;

                    default:
                        throw new ArgumentException("Unsupported data type: " + dataRows[j]["datatype"]);
                }

                result[j] = new TreeNode((string)dataRows[j]["name"]);
                // The Tag holds the VarInfo, so later code can get the name, type and interval
                // from the node without reading the row again.
                result[j].Tag = new VarInfo((string)dataRows[j]["Name"], type,
                    Int32.Parse((string)dataRows[j]["refreshintv"]));
            }

            return result;
        }

        /// <summary>
        /// Scans only the top-level nodes and matches Text exactly, so nested children are never
        /// checked.
        /// </summary>
        internal static bool ContainsVarName(this TreeNodeCollection collection, string varName)
        {
            foreach (TreeNode node in collection)
            {
                if (node.Text == varName)
                {
                    return true;
                }
            }

            return false;
        }
    }
}
