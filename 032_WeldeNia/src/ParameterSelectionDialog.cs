/*
 * Dialog for choosing parameter rows of one phase class and the columns to use from them. The
 * constructor lists the reference parameter's columns as checked items. It also builds a checkable
 * tree under a PhasesTreeNode for that parameter's class. SelectedParameters and
 * SelectedParametersProperties preset or read back both choices. Checking a phases or phase node
 * checks its children, except while the SelectedParameters setter runs.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia
{
	public partial class ParameterSelectionDialog : Form
	{
		/// <summary>
		/// Set by the SelectedParameters setter so that its own checks on nodes and parents do not
		/// cascade down to sibling nodes.
		/// </summary>
		bool doNotCheckChildNodes;
		public ParameterSelectionDialog()
		{
			InitializeComponent();
		}

		public ParameterSelectionDialog(BatchConfigDataSet.BC_PARAMSRow ReferenceParameter)
		{
			InitializeComponent();
			listViewParameters.SmallImageList = batchConfigTreeView.ImageList;
			batchConfigTreeView.Data = (BatchConfigDataSet)ReferenceParameter.Table.DataSet;
			RefreshPropertyList(ReferenceParameter);
			RefreshTreeView(ReferenceParameter);
		}

		private void RefreshPropertyList(BatchConfigDataSet.BC_PARAMSRow ReferenceParameter)
		{
			foreach (DataColumn c in ReferenceParameter.Table.Columns)
			{
				switch (c.ColumnName)
				{
					// ID and BC_PHASE_ID are left out of the list; every other column starts out
					// checked.
					case "ID":
					case "BC_PHASE_ID":
						continue;
					default:
						break;
				}
				ListViewItem item = new ListViewItem(c.ColumnName);
				item.SubItems.Add(ReferenceParameter[c.ColumnName].ToString());
				item.Checked = true;
				item.ImageIndex = 13;
				item.Tag = c;
				listViewParameters.Items.Add(item);
			}
		}

		private void RefreshTreeView(BatchConfigDataSet.BC_PARAMSRow ReferenceParameter)
		{
			PhasesTreeNode tn = new PhasesTreeNode();
			// The root is the class that owns the parameter's phase, reached through the phase
			// row's parent relation.
			BatchConfigDataSet.BC_CLASSESRow ClassRow = ReferenceParameter.BC_PHASESRow.BC_CLASSESRow;
			batchConfigTreeView.Nodes.Add(tn);
			tn.Init(ClassRow[LanguageHelper.LanguageFieldName].ToString(), ClassRow);
			tn.Expand();
			foreach (TreeNode tn1 in tn.Nodes)
			{
				AddCheckedHandler(ReferenceParameter);
			}
		}

		void AddCheckedHandler(BatchConfigDataSet.BC_PARAMSRow ReferenceParameter)
		{
			batchConfigTreeView.AfterCheck += (a, b) =>
				{
					if (b.Node.Checked)
						b.Node.ForeColor = Color.Blue;
					else
						b.Node.ForeColor = Color.Black;
					if (doNotCheckChildNodes)
						return;
					// Only PhasesTreeNode and PhaseTreeNode push their state down. Setting each
					// child's Checked raises AfterCheck again, so a check on the class level
					// reaches the parameters.
					if (b.Node is PhaseTreeNode)
						foreach(TreeNode tn in b.Node.Nodes)
							tn.Checked = b.Node.Checked;
					else if (b.Node is PhasesTreeNode)
						foreach (TreeNode tn in b.Node.Nodes)
							tn.Checked = b.Node.Checked;
				};
		}

		public BatchConfigDataSet.BC_PARAMSRow[] SelectedParameters
		{
			get
			{
				List<TreeNode> Nodes = new List<TreeNode>();
				List<BatchConfigDataSet.BC_PARAMSRow> Rows = new List<BatchConfigDataSet.BC_PARAMSRow>();
				// Collects checked nodes at every depth, then keeps only parameter nodes, so
				// checked class or phase nodes add no rows.
				GetCheckedNodes(batchConfigTreeView.Nodes, Nodes);
				foreach (TreeNode tn in Nodes)
				{
					if (tn is ParamTreeNode)
					{
						ParamTreeNode ptn = tn as ParamTreeNode;
						Rows.Add((BatchConfigDataSet.BC_PARAMSRow)ptn.Row);
					}
				}
				return Rows.ToArray();
			}
			set
			{
				doNotCheckChildNodes = true;
				// Clears all checks under the first root before marking the given rows. Each
				// matching node's parent is checked and expanded so the match is visible.
				batchConfigTreeView.SetCheckState(batchConfigTreeView.Nodes[0], false);
				foreach (var sp in value)
				{
					foreach (CustomTreeNode ctn in batchConfigTreeView.FindNodesByRow(batchConfigTreeView.Nodes, sp))
					{
						ctn.Checked = true;
						ctn.Parent.Checked = true;
						ctn.Parent.Expand();
					}
				}
				doNotCheckChildNodes = false;
			}
		}

		public DataColumn[] SelectedParametersProperties
		{
			get
			{
				List<DataColumn> columns = new List<DataColumn>();
				foreach (ListViewItem item in listViewParameters.Items)
				{
					if (item.Checked)
						columns.Add(item.Tag as DataColumn);
				}
				return columns.ToArray();
			}
			set
			{
				foreach (ListViewItem item in listViewParameters.Items)
					item.Checked = value.Contains((DataColumn)item.Tag);
			}
		}

		/// <summary>
		/// Depth-first walk that adds checked nodes in tree order and also descends into unchecked
		/// nodes.
		/// </summary>
		public void GetCheckedNodes(TreeNodeCollection nodes, List<TreeNode> List)
		{
			foreach (TreeNode n in nodes)
			{
				if (n.Checked)
					List.Add(n);
				if (n.Nodes.Count > 0)
					GetCheckedNodes(n.Nodes, List);
			}
		}

		void ButtonCancel_Click(object sender, EventArgs e)
		{
			this.DialogResult = DialogResult.Cancel;
			this.Close();
		}

		void ButtonOK_Click(object sender, EventArgs e)
		{
			this.DialogResult = DialogResult.OK;
			this.Close();
		}
	}
}
