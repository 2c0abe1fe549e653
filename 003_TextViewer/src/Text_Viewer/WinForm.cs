/*
 * A read-only viewer window that Main opens only when the first command-line argument names an
 * existing file. On Load it reads font, style, background, window position and size, and the
 * save-on-exit flag from belsanix.ini beside the executable, then loads the file into the rich
 * text box as plain text and deletes it from disk. Key and mouse handlers stop typing and
 * selection, letting only paging and arrow keys through and exiting on F10 or Escape. Settings go
 * back to the same ini file through saveSettings, from the Save menu or on closing when
 * save-on-exit is checked. Clicked links are opened in the browser named by the registry's HTTP
 * open command.
 */
using System;
using System.Drawing;
using Microsoft.Win32;
using System.Drawing.Printing;
using System.Windows.Forms;
using Ini;



namespace Text_Viewer
{
	/// <summary>
	/// Main viewer window.
	/// </summary>
	public class WinForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.ContextMenu contextMenu1;
		private System.Windows.Forms.RichTextBox richTextBox1;
		private System.Windows.Forms.MainMenu mainMenu1;
		private System.Windows.Forms.MenuItem menuItemFile;
		private System.Windows.Forms.FontDialog fontDialog1;
		private System.Windows.Forms.MenuItem menuItemView;
		private System.Windows.Forms.MenuItem menuItemFont;
		private System.Windows.Forms.MenuItem menuItemExit;
		private System.Windows.Forms.MenuItem menuItemSave;
		private System.Windows.Forms.ColorDialog colorDialog1;
		private System.Windows.Forms.MenuItem menuItemBackground;
		private System.Windows.Forms.MenuItem menuItemRestore;
		private System.Windows.Forms.MenuItem menuItemSaveOnExit;
		private System.Windows.Forms.MenuItem menuItemUnusedSeparator;
		private System.Windows.Forms.MenuItem menuItemWidth;
		private System.Windows.Forms.MenuItem menuItemViewSeparator2;
		private System.Windows.Forms.MenuItem menuItemUnused;
		private System.Windows.Forms.MenuItem menuItemFileSeparator;
		private System.Windows.Forms.MenuItem menuItemViewSeparator1;
		/// <summary>
		/// Set by Main before the form is built and read by WinForm_Load, which opens and then
		/// deletes this path.
		/// </summary>
		static string currentFile="";
		private System.ComponentModel.Container components;
		private IniFile ini;
		public WinForm()
		{
			components = null;   //required for design support

			// saveSettings and menuItemRestore_Click build this same path themselves, so a rename
			// must change all three places.
			ini=new IniFile(Application.StartupPath + "\\belsanix.ini");

			// Required for Win Form Designer support		
			InitializeComponent();
		}

		protected override void Dispose(bool disposing)
		{
			if(disposing && (components != null)) components.Dispose();
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(WinForm));
			this.contextMenu1 = new System.Windows.Forms.ContextMenu();
			this.richTextBox1 = new System.Windows.Forms.RichTextBox();
			this.mainMenu1 = new System.Windows.Forms.MainMenu();
			this.menuItemFile = new System.Windows.Forms.MenuItem();
			this.menuItemRestore = new System.Windows.Forms.MenuItem();
			this.menuItemSave = new System.Windows.Forms.MenuItem();
			this.menuItemSaveOnExit = new System.Windows.Forms.MenuItem();
			this.menuItemFileSeparator = new System.Windows.Forms.MenuItem();
			this.menuItemExit = new System.Windows.Forms.MenuItem();
			this.menuItemView = new System.Windows.Forms.MenuItem();
			this.menuItemFont = new System.Windows.Forms.MenuItem();
			this.menuItemViewSeparator1 = new System.Windows.Forms.MenuItem();
			this.menuItemWidth = new System.Windows.Forms.MenuItem();
			this.menuItemViewSeparator2 = new System.Windows.Forms.MenuItem();
			this.menuItemBackground = new System.Windows.Forms.MenuItem();
			this.fontDialog1 = new System.Windows.Forms.FontDialog();
			this.colorDialog1 = new System.Windows.Forms.ColorDialog();
			this.menuItemUnused = new System.Windows.Forms.MenuItem();
			this.menuItemUnusedSeparator = new System.Windows.Forms.MenuItem();
			this.SuspendLayout();
			// 
			// richTextBox1
			// 
			this.richTextBox1.AcceptsTab = true;
			this.richTextBox1.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(255)), ((System.Byte)(192)));
			this.richTextBox1.ContextMenu = this.contextMenu1;
			this.richTextBox1.Cursor = System.Windows.Forms.Cursors.Arrow;
			this.richTextBox1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.richTextBox1.Font = new System.Drawing.Font("Andale Mono", 8.25F, System.Drawing.FontStyle.Regular, GraphicsUnit.Point, ((System.Byte)(0)));
			this.richTextBox1.Location = new System.Drawing.Point(0, 0);
			this.richTextBox1.Name = "richTextBox1";
			this.richTextBox1.Size = new System.Drawing.Size(592, 354);
			this.richTextBox1.TabIndex = 0;
			this.richTextBox1.Text = "";
			this.richTextBox1.WordWrap = false;
			this.richTextBox1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.richTextBox1_KeyDown);
			this.richTextBox1.MouseDown += new System.Windows.Forms.MouseEventHandler(this.richTextBox1_MouseDown);
			this.richTextBox1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.richTextBox1_KeyPress);
			this.richTextBox1.MouseMove += new System.Windows.Forms.MouseEventHandler(this.richTextBox1_MouseMove);
			this.richTextBox1.MouseUp += new System.Windows.Forms.MouseEventHandler(this.richTextBox1_MouseUp);
			this.richTextBox1.KeyUp += new System.Windows.Forms.KeyEventHandler(this.richTextBox1_KeyUp);
			this.richTextBox1.LinkClicked += new System.Windows.Forms.LinkClickedEventHandler(this.richTextBox1_LinkClicked);
			this.richTextBox1.DragOver += new System.Windows.Forms.DragEventHandler(this.richTextBox1_DragOver);
			// 
			// mainMenu1
			// 
			this.mainMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					  this.menuItemFile,
																					  this.menuItemView});
			this.mainMenu1.RightToLeft = System.Windows.Forms.RightToLeft.No;
			// 
			// menuItemFile
			// 
			this.menuItemFile.Index = 0;
			this.menuItemFile.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						 this.menuItemRestore,
																						 this.menuItemSave,
																						 this.menuItemSaveOnExit,
																						 this.menuItemFileSeparator,
																						 this.menuItemExit});
			this.menuItemFile.Text = "&File";
			// 
			// menuItemRestore
			// 
			this.menuItemRestore.Index = 0;
			this.menuItemRestore.Text = "&Restore Default Settings";
			this.menuItemRestore.Click += new System.EventHandler(this.menuItemRestore_Click);
			// 
			// menuItemSave
			// 
			this.menuItemSave.Index = 1;
			this.menuItemSave.Text = "&Save Settings";
			this.menuItemSave.Click += new System.EventHandler(this.menuItemSave_Click);
			// 
			// menuItemSaveOnExit
			// 
			this.menuItemSaveOnExit.Index = 2;
			this.menuItemSaveOnExit.Text = "Save Settings on &Exit";
			this.menuItemSaveOnExit.Click += new System.EventHandler(this.menuItemSaveOnExit_Click);
			// 
			// menuItemFileSeparator
			// 
			this.menuItemFileSeparator.Index = 3;
			this.menuItemFileSeparator.Text = "-";
			// 
			// menuItemExit
			// 
			this.menuItemExit.Index = 4;
			this.menuItemExit.Text = "E&xit";
			this.menuItemExit.Click += new System.EventHandler(this.menuItemExit_Click);
			// 
			// menuItemView
			// 
			this.menuItemView.Index = 1;
			this.menuItemView.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						 this.menuItemFont,
																						 this.menuItemViewSeparator1,
																						 this.menuItemWidth,
																						 this.menuItemViewSeparator2,
																						 this.menuItemBackground});
			this.menuItemView.Text = "View";
			// 
			// menuItemFont
			// 
			this.menuItemFont.Index = 0;
			this.menuItemFont.Text = "&Font";
			this.menuItemFont.Click += new System.EventHandler(this.menuItemFont_Click);
			// 
			// menuItemViewSeparator1
			// 
			this.menuItemViewSeparator1.Index = 1;
			this.menuItemViewSeparator1.Text = "-";
			// 
			// menuItemWidth
			// 
			this.menuItemWidth.Index = 2;
			this.menuItemWidth.Text = "Full Screen &Width";
			this.menuItemWidth.Click += new System.EventHandler(this.menuItemWidth_Click);
			// 
			// menuItemViewSeparator2
			// 
			this.menuItemViewSeparator2.Index = 3;
			this.menuItemViewSeparator2.Text = "-";
			// 
			// menuItemBackground
			// 
			this.menuItemBackground.Index = 4;
			this.menuItemBackground.Text = "Window &Background";
			this.menuItemBackground.Click += new System.EventHandler(this.menuItemBackground_Click);
			// 
			// fontDialog1
			// 
			this.fontDialog1.FixedPitchOnly = true;
			this.fontDialog1.ShowColor = true;
			// 
			// menuItemUnused
			// 
			this.menuItemUnused.Index = -1;
			this.menuItemUnused.Text = "";
			// 
			// menuItemUnusedSeparator
			// 
			this.menuItemUnusedSeparator.Index = -1;
			this.menuItemUnusedSeparator.Text = "-";
			// 
			// WinForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(7, 13);
			this.ClientSize = new System.Drawing.Size(592, 354);
			this.Controls.Add(this.richTextBox1);
			this.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Regular, GraphicsUnit.Point, ((System.Byte)(0)));
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Menu = this.mainMenu1;
			this.Name = "WinForm";
			this.Text = "BELSANIX";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.WinForm_Closing);
			this.Load += new System.EventHandler(this.WinForm_Load);
			this.ResumeLayout(false);

		}
		#endregion

		[STAThread]
		static void Main(string[] args)
		{
			if(args.Length>0)
			{
				// The path is upper-cased before the existence check.
				currentFile=args[0].ToUpper();

				if(System.IO.File.Exists(currentFile)) Application.Run(new WinForm());
				else MessageBox.Show("Invalid Filename!  "+currentFile);
			}
			else MessageBox.Show("No file specified!\nUsage: \"belsanix.exe <file>\"");
		}

		private void richTextBox1_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
				// MouseDown, MouseUp, DragOver and left-button MouseMove all collapse the
				// selection to zero length, so text cannot stay selected.
				richTextBox1.SelectionLength=0;            
		}

		private void richTextBox1_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			richTextBox1.SelectionLength=0;
		}

		private void richTextBox1_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
		{
			richTextBox1.SelectionLength=0;
		}

		private void richTextBox1_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if(e.KeyCode==Keys.F10) Application.Exit();
			if(e.KeyCode==Keys.Escape) Application.Exit();
			// Every key other than PageUp, PageDown, Up and Down is marked handled, so the box
			// only scrolls; KeyUp repeats these same checks.
			if(e.KeyCode!=Keys.PageUp && e.KeyCode!=Keys.PageDown && 
				e.KeyCode!=Keys.Up && e.KeyCode!=Keys.Down) e.Handled = true; 
		}

		private void richTextBox1_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			// Marking every character handled keeps typed text out of the box.
			e.Handled = true;
		}

		private void richTextBox1_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if(e.KeyCode==Keys.F10) Application.Exit();
			if(e.KeyCode==Keys.Escape) Application.Exit();
			if(e.KeyCode!=Keys.PageUp && e.KeyCode!=Keys.PageDown && 
				e.KeyCode!=Keys.Up && e.KeyCode!=Keys.Down) e.Handled = true; 
		}

		private void richTextBox1_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if(e.Button==System.Windows.Forms.MouseButtons.Left) richTextBox1.SelectionLength=0;
		}

		private void menuItemFont_Click(object sender, System.EventArgs e)
		{
			// The dialog opens on the current font, and its FixedPitchOnly setting offers only
			// monospaced fonts.
			fontDialog1.Font=richTextBox1.Font;
			if(fontDialog1.ShowDialog()==DialogResult.OK) richTextBox1.Font=fontDialog1.Font;
		}

		private void menuItemExit_Click(object sender, System.EventArgs e)
		{
			Application.Exit();
		}

		private string getDefaultBrowser()
		{
			string browser = string.Empty;
			RegistryKey key = null;
			try
			{
				key = Registry.ClassesRoot.OpenSubKey(@"HTTP\shell\open\command", false);

				//trim off quotes
				browser = key.GetValue(null).ToString().ToLower().Replace("\"", "");
				// Example: a value of "c:\app\run.exe" -- "%1" becomes c:\app\run.exe -- %1 once
				// lower-cased and unquoted; it does not end in exe, so it is cut after the last
				// ".exe" to c:\app\run.exe.
				if (!browser.EndsWith("exe"))
				{
					//get rid of everything after the ".exe"
					browser = browser.Substring(0, browser.LastIndexOf(".exe") + 4);
				}
			}
			finally
			{
				if (key != null) key.Close();
			}
			return browser;
		}


		private void richTextBox1_LinkClicked(object sender, System.Windows.Forms.LinkClickedEventArgs e)
		{
            System.Diagnostics.Process myProcess = new System.Diagnostics.Process();
			myProcess.StartInfo.FileName=getDefaultBrowser();
			// The link text is passed as the browser's command-line argument.
			myProcess.StartInfo.Arguments=e.LinkText; 
			myProcess.Start();
		}

		private void saveSettings()
		{
			try
			{
				// Font.ToString gives text of the form [Font: Name=..., Size=..., ...], which the
				// regex in WinForm_Load parses back; the style is stored separately, for example
				// "Bold, Italic".
				ini.IniWriteValue("main", "font", richTextBox1.Font.ToString());					
				ini.IniWriteValue("main", "fontstyle", richTextBox1.Font.Style.ToString());									
				ini.IniWriteValue("main","background", richTextBox1.BackColor.ToArgb().ToString());
				// Geometry is written only in the normal window state, so a maximized or minimized
				// size is never stored and older values remain.
				if(WindowState==FormWindowState.Normal)
				{
					ini.IniWriteValue("main","winPosX",Location.X.ToString());
					ini.IniWriteValue("main","winPosY",Location.Y.ToString());
					ini.IniWriteValue("main","winHeight",Size.Height.ToString());
					ini.IniWriteValue("main","winWidth",Size.Width.ToString());
				}
				ini.IniWriteValue("main", "saveonexit", menuItemSaveOnExit.Checked.ToString());
			}
			catch(Exception ex)
			{
				// After any write error the ini file is deleted so the next start uses defaults; a
				// failure to delete is ignored.
				MessageBox.Show("Problem writing INI file\nErasing belsanix.ini\n"+ex.Message);
				try
				{
					System.IO.File.Delete(Application.StartupPath + "\\belsanix.ini");									
				}
				catch{}
			}

		}

		private void menuItemSave_Click(object sender, System.EventArgs e)
		{
			saveSettings();
		}

		private void menuItemWidth_Click(object sender, System.EventArgs e)
		{
			Screen screen = Screen.PrimaryScreen;
			// Moves the window to the left edge, keeps its top and height, and widens it to the
			// primary screen's working-area width.
			Location = new Point(0, Location.Y);
			Size = new Size(screen.WorkingArea.Width, Height);
		}

		private void menuItemBackground_Click(object sender, System.EventArgs e)
		{
			if(colorDialog1.ShowDialog()==DialogResult.OK) richTextBox1.BackColor = colorDialog1.Color;
		}

		private void menuItemSaveOnExit_Click(object sender, System.EventArgs e)
		{
			// Toggles the check and writes it at once, so the choice persists even without Save
			// Settings.
			menuItemSaveOnExit.Checked^=true;
			ini.IniWriteValue("main", "saveonexit", menuItemSaveOnExit.Checked.ToString());
		}

		private void WinForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if(menuItemSaveOnExit.Checked) 	saveSettings();
		}

		private void menuItemRestore_Click(object sender, System.EventArgs e)
		{
			// Unchecking stops WinForm_Closing from writing the ini file back after it is deleted
			// here.
			menuItemSaveOnExit.Checked=false;
			System.IO.File.Delete(Application.StartupPath + "\\belsanix.ini");
			MessageBox.Show("Settings will be reset when you restart application");		
		}

		private void WinForm_Load(object sender, System.EventArgs e)
		{
			string sFont="";
			string fStyle="";
			Screen screen = Screen.PrimaryScreen;
			int xPos=0;
			// Defaults: left edge, a quarter of the working-area height down, current height, full
			// working-area width, white background.
			int yPos=(screen.WorkingArea.Height/4);
			int height=Size.Height;
			int width=screen.WorkingArea.Width;
			int background=Color.White.ToArgb();
			try
			{
				sFont=ini.IniReadValue("main", "font");
				fStyle=ini.IniReadValue("main", "fontstyle");
				// A missing key reads as "", and Convert.ToInt16 throws on it; the empty catch
				// then leaves this and every later value at its default, so a missing winPosX also
				// drops background and saveonexit.
				xPos=Convert.ToInt16(ini.IniReadValue("main", "winPosX"));
				yPos=Convert.ToInt16(ini.IniReadValue("main", "winPosY"));
				height=Convert.ToInt16(ini.IniReadValue("main", "winHeight"));
				width=Convert.ToInt16(ini.IniReadValue("main", "winWidth"));
				background=Convert.ToInt32(ini.IniReadValue("main", "background"));
				menuItemSaveOnExit.Checked=Convert.ToBoolean(ini.IniReadValue("main", "saveonexit"));
			}
			catch{}
		
			Location=new Point(xPos,yPos);
			Size=new Size(width, height);

			// The file is consumed: it is deleted after loading, so a second run with the same
			// path fails Main's existence check.
			richTextBox1.LoadFile(currentFile,RichTextBoxStreamType.PlainText);
			System.IO.File.Delete(currentFile);
			
			FontStyle fs=FontStyle.Regular;

			// Only Bold and Italic are recognized in the comma-separated style text; other parts
			// are ignored.
			foreach(string s in fStyle.Split(','))
			{
				if(s.Trim(' ')=="Bold") fs |=FontStyle.Bold;
				if(s.Trim(' ')=="Italic") fs |=FontStyle.Italic;
			}
		

			// Example: "[Font: Name=Courier New, Size=10, Units=3]" gives group 1 "Courier New"
			// and group 2 "10".
			string regExpression=".*Name=(?<1>[\\w*|\\s*]*),? Size=(?<2>[\\d*|.?]*),?";

			System.Text.RegularExpressions.Regex r = new System.Text.RegularExpressions.Regex(regExpression);
			System.Text.RegularExpressions.Match m = r.Match(sFont);

			// With no match, as on a first run with an empty font string, neither the saved
			// background nor the font is applied and the designer defaults stay.
			if (m.Success) 
			{
				richTextBox1.BackColor=Color.FromArgb(background);
				richTextBox1.Font=new Font(m.Groups[1].Value, Convert.ToSingle(m.Groups[2].Value), fs);
			}
		}
	}
}
