using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;

namespace ReaderManager.Tests
{
	/// <summary>
	/// What the user does while a test runs: the program's message boxes are answered (OK unless told,
	/// their texts kept), and a dialog the test expects is filled in when it opens, modal or not.
	/// </summary>
	public sealed class Screen : IDisposable
	{
		private readonly System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 50 };
		private readonly List<KeyValuePair<Type, Action<Form>>> dialogs = new List<KeyValuePair<Type, Action<Form>>>();
		public readonly List<string> Messages = new List<string>();
		public DialogResult Answer = DialogResult.OK;

		public Screen()
		{
			timer.Tick += Tick;
			timer.Start();
		}

		/// <summary>Fills in the next dialog of that type when it is shown.</summary>
		public void OnDialog<T>(Action<T> fill) where T : Form
		{
			dialogs.Add(new KeyValuePair<Type, Action<Form>>(typeof(T), f => fill((T)f)));
		}

		private void Tick(object sender, EventArgs e)
		{
			foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
			{
				if (form.GetType().Name == "MessageBoxForm")
				{
					Messages.Add((string)form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form));
					form.DialogResult = Answer;
					continue;
				}
				int i = dialogs.FindIndex(d => d.Key == form.GetType());
				if (i >= 0 && form.Visible)
				{
					Action<Form> fill = dialogs[i].Value;
					dialogs.RemoveAt(i);
					fill(form);
				}
			}
		}

		public void Dispose()
		{
			timer.Dispose();
		}

		/// <summary>A control or component field of a form, by name.</summary>
		public static T Get<T>(object form, string name)
		{
			for (Type t = form.GetType(); t != null; t = t.BaseType)
			{
				FieldInfo field = t.GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance);
				if (field != null)
					return (T)field.GetValue(form);
			}
			throw new MissingFieldException(form.GetType().Name, name);
		}

		public static void Click(object form, string button)
		{
			Get<Button>(form, button).PerformClick();
		}

		public static void Menu(object form, string item)
		{
			Get<MenuItem>(form, item).PerformClick();
		}

		/// <summary>Puts exactly these tags (Tag elements) in the tag field of the test command (RFID_FIELD).</summary>
		public static void Place(params string[] tags)
		{
			string field = Environment.GetEnvironmentVariable("RFID_FIELD");
			if (field != null)
				System.IO.File.WriteAllText(field, "<Field>" + string.Concat(tags) + "</Field>");
		}

		/// <summary>Lets the windows handle their messages until the condition holds or twenty seconds pass.</summary>
		public static bool WaitFor(Func<bool> condition)
		{
			DateTime until = DateTime.Now.AddSeconds(20);
			while (DateTime.Now < until)
			{
				Application.DoEvents();
				if (condition())
					return true;
				Thread.Sleep(50);
			}
			return condition();
		}
	}
}
