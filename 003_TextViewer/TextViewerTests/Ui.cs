using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Threading;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

/// <summary>
/// Runs a program's start on a thread of its own and plays the test's steps on the windows that
/// open, one step a window, as a person answers them; a step that opens a modal window hands the
/// next step that window.
/// </summary>
internal static class Ui
{
	public static void Run(Action start, params Action<Form>[] steps)
	{
		Exception failure = null;
		Queue<Action<Form>> queue = new Queue<Action<Form>>(steps);
		Thread thread = new Thread(() =>
		{
			try
			{
				Arm(queue, e => failure = failure ?? e);
				start();
			}
			catch (Exception e)
			{
				failure = failure ?? e;
			}
		});
		thread.SetApartmentState(ApartmentState.STA);
		thread.Start();
		if (!thread.Join(60000)) failure = failure ?? new TimeoutException("The program did not end; steps left: " + queue.Count);
		if (failure is TargetInvocationException) failure = failure.InnerException;
		if (failure != null) ExceptionDispatchInfo.Capture(failure).Throw();
		Assert.Empty(queue);
	}

	private static void Arm(Queue<Action<Form>> steps, Action<Exception> fail)
	{
		if (steps.Count == 0) return;
		System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 };
		timer.Tick += (s, e) =>
		{
			Form top = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && !f.IsDisposed);
			if (top == null) return;
			timer.Dispose();
			if (steps.Count == 0) return;
			Action<Form> step = steps.Dequeue();
			Arm(steps, fail);
			try
			{
				step(top);
			}
			catch (Exception ex)
			{
				fail(ex);
				steps.Clear();
				CloseAll();
			}
		};
		timer.Start();
	}

	/// <summary>After a failed step, closes whatever window is on top until the program ends.</summary>
	private static void CloseAll()
	{
		System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 };
		timer.Tick += (s, e) => Application.OpenForms.Cast<Form>().LastOrDefault()?.Close();
		timer.Start();
	}

	/// <summary>Calls the program's own static Main, as its start does.</summary>
	public static Action Main(Type program, params string[] args)
	{
		return () => program.GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, new object[] { args });
	}

	public static T Field<T>(object owner, string name)
	{
		return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
	}

	/// <summary>Raises a control's event through its protected On method, as Windows does.</summary>
	public static void Raise(Control control, string method, EventArgs args)
	{
		control.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(control, new object[] { args });
	}

	/// <summary>A step for a message box: checks its text, then clicks the button of that caption.</summary>
	public static Action<Form> Answer(string message, string button = "OK")
	{
		return box =>
		{
			Assert.Equal(message, Message(box));
			Press(box, button);
		};
	}

	/// <summary>The text of a message box, or else the window's title.</summary>
	private static string Message(Form box)
	{
		FieldInfo text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
		return text != null ? (string)text.GetValue(box) : box.Text;
	}

	/// <summary>Clicks the button of that caption in a window.</summary>
	public static void Press(Form window, string caption)
	{
		Button button = Controls(window).OfType<Button>().First(b => b.Text.Replace("&", "") == caption);
		button.PerformClick();
	}

	private static IEnumerable<Control> Controls(Control parent)
	{
		foreach (Control child in parent.Controls)
		{
			yield return child;
			foreach (Control inner in Controls(child)) yield return inner;
		}
	}
}
