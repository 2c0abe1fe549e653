using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;
using Xunit;
using Text_Viewer;

public class ViewerTests
{
	private static readonly string Ini = Application.StartupPath + "/belsanix.ini";

	private static Action Start(string file)
	{
		File.WriteAllText(file, "some text");
		return Ui.Main(typeof(WinForm), file);
	}

	private static MenuItem Menu(Form form, string name)
	{
		return Ui.Field<MenuItem>(form, name);
	}

	[Fact]
	public void StartShowsTheFileAndDeletesIt()
	{
		File.WriteAllText("VIEW.TXT", "first line\nsecond line");
		string shown = null;
		Ui.Run(Ui.Main(typeof(WinForm), "view.txt"),
			form =>
			{
				shown = Ui.Field<RichTextBox>(form, "richTextBox1").Text;
				form.Close();
			});
		Assert.Equal("first line\nsecond line", shown);
		Assert.False(File.Exists("VIEW.TXT"));
	}

	[Fact]
	public void MainRefusesAMissingFileAndNoArgument()
	{
		Ui.Run(Ui.Main(typeof(WinForm), "missing.txt"), Ui.Answer("Invalid Filename!  MISSING.TXT"));
		Ui.Run(Ui.Main(typeof(WinForm)), Ui.Answer("No file specified!\nUsage: \"belsanix.exe <file>\""));
	}

	[Fact]
	public void KeysAndMouseCannotChangeOrSelectTheText()
	{
		Ui.Run(Start("KEYS.TXT"),
			form =>
			{
				RichTextBox box = Ui.Field<RichTextBox>(form, "richTextBox1");
				KeyPressEventArgs typed = new KeyPressEventArgs('x');
				Ui.Raise(box, "OnKeyPress", typed);
				Assert.True(typed.Handled);
				foreach (Keys key in new[] { Keys.Delete, Keys.Back, Keys.V | Keys.Control, Keys.Left })
				{
					KeyEventArgs down = new KeyEventArgs(key), up = new KeyEventArgs(key);
					Ui.Raise(box, "OnKeyDown", down);
					Ui.Raise(box, "OnKeyUp", up);
					Assert.True(down.Handled && up.Handled, key.ToString());
				}
				foreach (Keys key in new[] { Keys.PageUp, Keys.PageDown, Keys.Up, Keys.Down })
				{
					KeyEventArgs down = new KeyEventArgs(key);
					Ui.Raise(box, "OnKeyDown", down);
					Assert.False(down.Handled, key.ToString());
				}
				Assert.Equal("some text", box.Text);
				MouseEventArgs left = new MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0);
				foreach (string mouse in new[] { "OnMouseDown", "OnMouseUp", "OnMouseMove" })
				{
					box.Select(0, 4);
					Ui.Raise(box, mouse, left);
					Assert.Equal(0, box.SelectionLength);
				}
				box.Select(0, 4);
				Ui.Raise(box, "OnDragOver", new DragEventArgs(null, 0, 5, 5, DragDropEffects.All, DragDropEffects.None));
				Assert.Equal(0, box.SelectionLength);
				Ui.Raise(box, "OnKeyDown", new KeyEventArgs(Keys.F10));
			});
		Ui.Run(Start("ESCAPE.TXT"), form => Ui.Raise(Ui.Field<RichTextBox>(form, "richTextBox1"), "OnKeyUp", new KeyEventArgs(Keys.Escape)));
	}

	[Fact]
	public void ViewMenuSetsFontWidthAndBackground()
	{
		File.Delete(Ini);
		Ui.Run(Start("VIEWMENU.TXT"),
			form =>
			{
				Menu(form, "menuItemWidth").PerformClick();
				Assert.Equal(0, form.Left);
				Assert.Equal(Screen.PrimaryScreen.WorkingArea.Width, form.Width);
				Assert.True(Ui.Field<FontDialog>(form, "fontDialog1").FixedPitchOnly);
				Menu(form, "menuItemFont").PerformClick();
			},
			dialog =>
			{
				Ui.Field<ListBox>(Ui.Field<FontDialog>(Application.OpenForms[0], "fontDialog1"), "fontsizeListBox").SelectedItem = "14";
				Ui.Press(dialog, "OK");
			},
			form =>
			{
				Assert.Equal(14, Ui.Field<RichTextBox>(form, "richTextBox1").Font.Size);
				Menu(form, "menuItemBackground").PerformClick();
			},
			dialog =>
			{
				Ui.Field<ColorDialog>(Application.OpenForms[0], "colorDialog1").Color = Color.Navy;
				Ui.Press(dialog, "OK");
			},
			form =>
			{
				Assert.Equal(Color.Navy.ToArgb(), Ui.Field<RichTextBox>(form, "richTextBox1").BackColor.ToArgb());
				form.Close();
			});
	}

	[Fact]
	public void SavedSettingsComeBackAtTheNextStart()
	{
		File.Delete(Ini);
		Font font = new Font(FontFamily.GenericMonospace, 11, FontStyle.Bold | FontStyle.Italic);
		Ui.Run(Start("SAVE.TXT"),
			form =>
			{
				RichTextBox box = Ui.Field<RichTextBox>(form, "richTextBox1");
				box.Font = font;
				box.BackColor = Color.FromArgb(255, 10, 20, 30);
				form.Location = new Point(40, 50);
				form.Size = new Size(500, 300);
				Menu(form, "menuItemSave").PerformClick();
				form.Close();
			});
		Assert.Contains("saveonexit=False", File.ReadAllText(Ini));
		Ui.Run(Start("SAVE.TXT"),
			form =>
			{
				RichTextBox box = Ui.Field<RichTextBox>(form, "richTextBox1");
				Assert.Equal(font, box.Font);
				Assert.Equal(Color.FromArgb(255, 10, 20, 30), box.BackColor);
				Assert.Equal(new Point(40, 50), form.Location);
				Assert.Equal(new Size(500, 300), form.Size);
				Menu(form, "menuItemExit").PerformClick();
			});
	}

	[Fact]
	public void SaveOnExitSavesAtOnceAndOnClosingUntilRestored()
	{
		File.Delete(Ini);
		Ui.Run(Start("ONEXIT.TXT"),
			form =>
			{
				Menu(form, "menuItemSaveOnExit").PerformClick();
				Assert.Equal("[main]\r\nsaveonexit=True\r\n", File.ReadAllText(Ini));
				form.Location = new Point(60, 70);
				form.Close();
			});
		Assert.Contains("winPosX=60", File.ReadAllText(Ini));
		Ui.Run(Start("ONEXIT.TXT"),
			form =>
			{
				Assert.True(Menu(form, "menuItemSaveOnExit").Checked);
				Menu(form, "menuItemRestore").PerformClick();
			},
			Ui.Answer("Settings will be reset when you restart application"),
			form =>
			{
				Assert.False(Menu(form, "menuItemSaveOnExit").Checked);
				form.Close();
			});
		Assert.False(File.Exists(Ini));
	}

	[Fact]
	public void AClickedLinkStartsTheRegisteredBrowser()
	{
		string browser = "/tmp/belsanix-browser.exe", opened = "/tmp/belsanix-browser.out", command = @"HTTP\shell\open\command";
		string created = new[] { "HTTP", @"HTTP\shell", @"HTTP\shell\open", command }.FirstOrDefault(k => Registry.ClassesRoot.OpenSubKey(k) == null);
		File.Delete(opened);
		File.WriteAllText(browser, "#!/bin/sh\necho \"$1\" > " + opened + "\n");
		Process.Start("chmod", "+x " + browser).WaitForExit();
		using (RegistryKey key = Registry.ClassesRoot.CreateSubKey(command))
		{
			object before = key.GetValue(null);
			key.SetValue(null, "\"" + browser + "\" \"%1\"");
			try
			{
				Ui.Run(Start("LINK.TXT"),
					form =>
					{
						Ui.Raise(Ui.Field<RichTextBox>(form, "richTextBox1"), "OnLinkClicked", new LinkClickedEventArgs("http://example.com/page"));
						form.Close();
					});
				for (int i = 0; i < 100 && !File.Exists(opened); i++) Thread.Sleep(100);
				Assert.Equal("http://example.com/page\n", File.ReadAllText(opened));
			}
			finally
			{
				if (created != null) Registry.ClassesRoot.DeleteSubKeyTree(created);
				else if (before == null) key.DeleteValue("", false);
				else key.SetValue(null, before);
				File.Delete(browser);
				File.Delete(opened);
			}
		}
	}
}
