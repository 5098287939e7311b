// Stand-in for the Infragistics tabbed MDI manager: its parent form becomes a plain MDI container.
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTabbedMdi
{
	public class UltraTabbedMdiManager : Component, ISupportInitialize
	{
		public UltraTabbedMdiManager(IContainer container)
		{
			container.Add(this);
		}

		public Form MdiParent
		{
			set { value.IsMdiContainer = true; }
		}

		public void BeginInit() { }

		public void EndInit() { }
	}
}
