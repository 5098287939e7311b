// Stand-in for the Infragistics tree control, over the WinForms TreeView: nodes keyed by string,
// single selection, the active node.
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree
{
	public enum SelectType { Single }

	public class Override
	{
		public SelectType SelectionType;
	}

	public class UltraTree : TreeView, ISupportInitialize
	{
		private readonly TreeNodesCollection nodes;

		public UltraTree()
		{
			nodes = new TreeNodesCollection(base.Nodes);
			HideSelection = false;
		}

		public Override Override { get; set; }

		public new TreeNodesCollection Nodes { get { return nodes; } }

		/// <summary>
		/// Holds at most the active node in this stub, so selecting and activating are one; the
		/// Infragistics tree keeps selected nodes apart from ActiveNode and can hold several.
		/// </summary>
		public SelectedNodesCollection SelectedNodes
		{
			get { return new SelectedNodesCollection(ActiveNode); }
		}

		public UltraTreeNode ActiveNode
		{
			get { return SelectedNode == null ? null : (UltraTreeNode)SelectedNode.Tag; }
			set { SelectedNode = value == null ? null : value.TreeNode; }
		}

		public void BeginInit() { }

		public void EndInit() { }

		protected override void OnMouseDown(MouseEventArgs e)
		{
			// A right click selects the node under the mouse, so that its context menu acts on it.
			TreeNode hit = GetNodeAt(e.X, e.Y);
			if (hit != null)
				SelectedNode = hit;
			base.OnMouseDown(e);
		}
	}

	public class UltraTreeNode
	{
		internal readonly TreeNode TreeNode;
		private readonly TreeNodesCollection nodes;

		internal UltraTreeNode(string key, string text)
		{
			TreeNode = new TreeNode(text);
			TreeNode.Name = key;
			TreeNode.Tag = this;
			nodes = new TreeNodesCollection(TreeNode.Nodes);
		}

		public TreeNodesCollection Nodes { get { return nodes; } }
		public string Key { get { return TreeNode.Name; } }
		public string Text { get { return TreeNode.Text; } }
		public int Level { get { return TreeNode.Level; } }

		public bool Expanded
		{
			set { if (value) TreeNode.Expand(); else TreeNode.Collapse(); }
		}

		public bool Selected
		{
			get { return TreeNode.TreeView != null && TreeNode.TreeView.SelectedNode == TreeNode; }
			set { if (value && TreeNode.TreeView != null) TreeNode.TreeView.SelectedNode = TreeNode; }
		}
	}

	public class TreeNodesCollection
	{
		private readonly TreeNodeCollection inner;

		internal TreeNodesCollection(TreeNodeCollection inner)
		{
			this.inner = inner;
		}

		public int Count { get { return inner.Count; } }

		public UltraTreeNode this[int index] { get { return (UltraTreeNode)inner[index].Tag; } }

		public UltraTreeNode this[string key]
		{
			get
			{
				int index = inner.IndexOfKey(key);
				return index < 0 ? null : this[index];
			}
		}

		public UltraTreeNode Add(string key, string text)
		{
			UltraTreeNode node = new UltraTreeNode(key, text);
			inner.Add(node.TreeNode);
			return node;
		}

		public bool Contains(string key) { return inner.ContainsKey(key); }

		public void RemoveAt(int index) { inner.RemoveAt(index); }

		public void Clear() { inner.Clear(); }
	}

	public class SelectedNodesCollection
	{
		private readonly UltraTreeNode selected;

		internal SelectedNodesCollection(UltraTreeNode selected)
		{
			this.selected = selected;
		}

		public int Count { get { return selected == null ? 0 : 1; } }

		/// <summary>
		/// Any index gives that node, or null when none is selected; the Infragistics collection
		/// throws for an index out of range.
		/// </summary>
		public UltraTreeNode this[int index] { get { return selected; } }
	}
}
