// Stand-in for the Infragistics grid, over the WinForms DataGrid (which shows related tables as
// bands too): data binding, the layout's value lists and the InitializeLayout event.
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Infragistics.Win
{
	public class ValueList
	{
		public ValueList(string key)
		{
			Key = key;
		}

		public string Key { get; private set; }
	}
}

namespace Infragistics.Win.UltraWinGrid
{
	public delegate void InitializeLayoutEventHandler(object sender, InitializeLayoutEventArgs e);

	public class InitializeLayoutEventArgs : EventArgs
	{
		public InitializeLayoutEventArgs(UltraGridLayout layout)
		{
			Layout = layout;
		}

		public UltraGridLayout Layout { get; private set; }
	}

	public class UltraGridLayout
	{
		private readonly ValueListsCollection valueLists = new ValueListsCollection();

		public ValueListsCollection ValueLists { get { return valueLists; } }
	}

	public class ValueListsCollection
	{
		private readonly List<ValueList> lists = new List<ValueList>();

		public ValueList Add(string key)
		{
			ValueList list = new ValueList(key);
			lists.Add(list);
			return list;
		}
	}

	public class UltraGrid : DataGrid
	{
		private readonly UltraGridLayout layout = new UltraGridLayout();

		public UltraGridLayout DisplayLayout { get { return layout; } }

		public event InitializeLayoutEventHandler InitializeLayout;

		/// <summary>Binds the grid and then lets its owner lay it out.</summary>
		public new void SetDataBinding(object dataSource, string dataMember)
		{
			base.SetDataBinding(dataSource, dataMember);
			if (InitializeLayout != null)
				InitializeLayout(this, new InitializeLayoutEventArgs(layout));
		}
	}
}
