/*
 * Keeps a list of Label controls created on demand, each added to the host form and then
 * reparented to the panel or group box if one was given. New labels stack downward 25 pixels
 * apart, and removal is last-in-first-out: the newest label is detached from its container before
 * it leaves the list.
 */
using System;
using System.Windows.Forms;

/// <summary>
/// Collection of labels placed on a form, panel or group box.
/// </summary>
public class LabelArray : System.Collections.CollectionBase
{
	private Form HostForm;
	private Panel HostPanel ;
	private GroupBox HostGroupBox ;

	public LabelArray (Form host)
	{
		HostForm = host;
	}
	public LabelArray(Form paramForm, Panel paramPanel)
	{
		HostForm = paramForm;
		HostPanel = paramPanel;
	}
	public LabelArray(Form paramForm, GroupBox paramGroupBox)
	{
		HostForm = paramForm;
		HostGroupBox = paramGroupBox;
	}
	public Label AddNewLabel()
	{
		Label LabelObject = new Label();
		base.List.Add(LabelObject);
		HostForm.Controls.Add(LabelObject);
		if (HostPanel != null)
			LabelObject.Parent = HostPanel;
		// Each constructor sets at most one container, so only one of these reparenting steps
		// applies.
		if (HostGroupBox != null)
			LabelObject.Parent = HostGroupBox;
		// Count already includes the new label, so the first label sits at 25 and the third at 75.
		LabelObject.Top = base.Count * 25;
		LabelObject.Left = 20;
		LabelObject.Width = 100;
		LabelObject.Text = "";
		return LabelObject;
	}

	public Label this[int Index]
	{
		get
		{
			return (Label)base.List[Index];	
		}
	}
	public void Remove() 
	{
		if (base.Count > 0)
		{
			if (HostPanel != null)
				HostPanel.Controls.Remove(this[base.Count - 1]);
			else if (HostGroupBox != null)
				HostGroupBox.Controls.Remove(this[base.Count - 1]);
			else
				HostForm.Controls.Remove(this[base.Count - 1]);
			base.List.RemoveAt(base.Count - 1);
		}
	}
	public void RemoveAll()
	{

		int iCount = base.Count;
		// The count is captured first because every Remove call shrinks Count.
		for (int i = 0; i <= iCount - 1; i++)
			Remove();

	}
}
