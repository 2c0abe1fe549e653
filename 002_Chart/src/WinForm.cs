/*
 * Charts the data file named on the command line. Main checks that the file exists, stores its
 * path in a static field and runs the form. On Load, the form reads every line, parses KEY=value
 * pairs into chart values, labels, titles and a chart type, and then fills the chart. After that,
 * the radio buttons and check boxes change the chart's style, 3D mode and gridlines.
 */
namespace Chart
{
	using System;
	using System.Drawing;
	using System.Collections;
	using System.ComponentModel;
	using System.IO;
	using System.Windows.Forms;
	using SoftwareFX.ChartFX.Lite;


	//************************************************
	/// <summary>
	///		An external application that can read a data
	///		file and display a chart.
	/// </summary>
	//************************************************
	public class WinForm : System.Windows.Forms.Form
	{
		public System.Collections.ArrayList chartAL = new ArrayList();  //This is an Array List to hold the lines of the File.
		/// <summary>
		/// Static so that Main can set it before the form exists; WinForm_Load reads it. It holds
		/// the upper-cased path.
		/// </summary>
		private static string currentFile = "";

		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.RadioButton radioBar;
		private System.Windows.Forms.RadioButton radioLine;
		private System.Windows.Forms.RadioButton radioPie;
		private System.Windows.Forms.CheckBox checkbox3D;
		private SoftwareFX.ChartFX.Lite.Chart chart;
		private System.Windows.Forms.RadioButton radioArea;
		private System.Windows.Forms.CheckBox checkboxGrid;
		private System.Windows.Forms.StatusBar statusBar;
		private System.Windows.Forms.StatusBarPanel statusBarPanel1;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public WinForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}


		[STAThread]
		static void Main(string[] args)
		{
			if (args.Length > 0)
			{
				currentFile = args[0].ToUpper();
				if (System.IO.File.Exists(currentFile)) 
					Application.Run(new WinForm());
				else
					MessageBox.Show("Invalid Filename!  " + currentFile);
			}
			else
				MessageBox.Show("No file specified!\nUsage: \"sbchart.exe <file>\"");
		}

		private void checkbox3D_CheckedChanged(object sender, System.EventArgs e)
		{
			chart.Chart3D = checkbox3D.Checked;
		}

		private void radioBar_CheckedChanged(object sender, System.EventArgs e)
		{
			chart.Gallery = Gallery.Bar;
		}

		private void radioLine_CheckedChanged(object sender, System.EventArgs e)
		{
			chart.Gallery = Gallery.Lines;
		}

		private void radioPie_CheckedChanged(object sender, System.EventArgs e)
		{
			chart.Gallery = Gallery.Pie;
		}

		private void radioArea_CheckedChanged(object sender, System.EventArgs e)
		{
			chart.Gallery = Gallery.Area;
		}

		private void WinForm_Load(object sender, System.EventArgs e)
		{
			string currentLine = "";

			try
			{
				using (StreamReader reader = new StreamReader(currentFile))
				{
					// Lines are stored in file order, and the later pairing of DATA and TAG
					// entries relies on that order.
					while ((currentLine = reader.ReadLine()) != null)
						chartAL.Add(currentLine);
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message);
				Application.Exit();
			}

			//Begin Data Loading
			System.Collections.ArrayList dataAL = new ArrayList();
			System.Collections.ArrayList tagAL = new ArrayList();
			int i;
			string l;
			int p;
			string key;
			string value;
			int j;

			for( i=0; i <chartAL.Count; i++)
			{
				l = chartAL[i].ToString();
				// p is one past the '=' sign, so "DATA1=12.5" gives p=6, key "DATA1=" and value
				// "12.5". A line with no '=' gives p=0, an empty key and the whole line as value,
				// so it matches nothing below.
				p = (l.IndexOf("=") + 1);
				key = l.Substring(0,p);
				key = key.ToUpper();
				value = l.Substring(p,(l.Length-p));

				// Every key starting with DATA except DATACOUNT= adds a value in file order, not
				// in the order of any number in the key.
				if (key.StartsWith("DATA") && !key.StartsWith("DATACOUNT="))
					dataAL.Add(value);
				if (key.StartsWith("TAG"))
					tagAL.Add(value);
				if (key.StartsWith("LEGEND="))
					chart.AxisY.Title.Text = value;
				// Setting a radio button's Checked raises its CheckedChanged handler, which sets
				// the gallery. Any other type leaves the chart type unchanged.
				if (key.StartsWith("TYPE="))
				{
					switch (value.ToUpper())
					{
						case "PIE":
							radioPie.Checked = true;
							break;
						case "BAR":
							radioBar.Checked = true;
							break;
						case "LINE":
							radioLine.Checked = true;
							break;
					}
				}
				if (key.StartsWith("SUBTITLE="))
					statusBarPanel1.Text = value;
				if (key.StartsWith("TITLE="))
				{
					chart.Titles[0].Text = value;
					this.Text = value;
				}
			}
			// Values and labels are paired by index, so the form exits when their counts differ or
			// when no values were found.
			if (dataAL.Count != tagAL.Count)
			{
				Application.Exit();
				return;
			}

			if (dataAL.Count < 1) 
			{
				Application.Exit();
				return;
			}

			// Opens one series with one point per DATA entry; values are written between OpenData
			// and CloseData.
			chart.OpenData(SoftwareFX.ChartFX.Lite.COD.Values, 1, dataAL.Count);
			for (j=0; j<dataAL.Count; j++)
			{
				chart.Legend[j] = tagAL[j].ToString();
				chart.Value[0,j] = Convert.ToDouble(dataAL[j]);
			}
			chart.CloseData(SoftwareFX.ChartFX.Lite.COD.Values);
		}

		private void checkboxGrid_CheckedChanged(object sender, System.EventArgs e)
		{
			// Toggles only the X-axis gridlines; the Y-axis gridlines are switched on in
			// InitializeComponent.
			chart.AxisX.Gridlines = checkboxGrid.Checked;
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(WinForm));
			this.panel1 = new System.Windows.Forms.Panel();
			this.checkboxGrid = new System.Windows.Forms.CheckBox();
			this.checkbox3D = new System.Windows.Forms.CheckBox();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.radioArea = new System.Windows.Forms.RadioButton();
			this.radioPie = new System.Windows.Forms.RadioButton();
			this.radioLine = new System.Windows.Forms.RadioButton();
			this.radioBar = new System.Windows.Forms.RadioButton();
			this.chart = new SoftwareFX.ChartFX.Lite.Chart();
			this.statusBar = new System.Windows.Forms.StatusBar();
			this.statusBarPanel1 = new System.Windows.Forms.StatusBarPanel();
			this.panel1.SuspendLayout();
			this.groupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.statusBarPanel1)).BeginInit();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.checkboxGrid);
			this.panel1.Controls.Add(this.checkbox3D);
			this.panel1.Controls.Add(this.groupBox1);
			this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panel1.Location = new System.Drawing.Point(0, 320);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(592, 72);
			this.panel1.TabIndex = 0;
			// 
			// checkboxGrid
			// 
			this.checkboxGrid.Location = new System.Drawing.Point(352, 8);
			this.checkboxGrid.Name = "checkboxGrid";
			this.checkboxGrid.TabIndex = 4;
			this.checkboxGrid.Text = "Vertical Grid";
			this.checkboxGrid.CheckedChanged += new System.EventHandler(this.checkboxGrid_CheckedChanged);
			// 
			// checkbox3D
			// 
			this.checkbox3D.Location = new System.Drawing.Point(352, 40);
			this.checkbox3D.Name = "checkbox3D";
			this.checkbox3D.TabIndex = 1;
			this.checkbox3D.Text = "3D Display";
			this.checkbox3D.CheckedChanged += new System.EventHandler(this.checkbox3D_CheckedChanged);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.radioArea);
			this.groupBox1.Controls.Add(this.radioPie);
			this.groupBox1.Controls.Add(this.radioLine);
			this.groupBox1.Controls.Add(this.radioBar);
			this.groupBox1.Location = new System.Drawing.Point(8, 8);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(336, 56);
			this.groupBox1.TabIndex = 0;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Chart Type";
			// 
			// radioArea
			// 
			this.radioArea.Location = new System.Drawing.Point(240, 24);
			this.radioArea.Name = "radioArea";
			this.radioArea.Size = new System.Drawing.Size(80, 24);
			this.radioArea.TabIndex = 3;
			this.radioArea.Text = "Area Chart";
			this.radioArea.CheckedChanged += new System.EventHandler(this.radioArea_CheckedChanged);
			// 
			// radioPie
			// 
			this.radioPie.Location = new System.Drawing.Point(168, 24);
			this.radioPie.Name = "radioPie";
			this.radioPie.Size = new System.Drawing.Size(72, 24);
			this.radioPie.TabIndex = 2;
			this.radioPie.Text = "Pie Chart";
			this.radioPie.CheckedChanged += new System.EventHandler(this.radioPie_CheckedChanged);
			// 
			// radioLine
			// 
			this.radioLine.Location = new System.Drawing.Point(88, 24);
			this.radioLine.Name = "radioLine";
			this.radioLine.Size = new System.Drawing.Size(80, 24);
			this.radioLine.TabIndex = 1;
			this.radioLine.Text = "Line Chart";
			this.radioLine.CheckedChanged += new System.EventHandler(this.radioLine_CheckedChanged);
			// 
			// radioBar
			// 
			this.radioBar.Checked = true;
			this.radioBar.Location = new System.Drawing.Point(16, 24);
			this.radioBar.Name = "radioBar";
			this.radioBar.Size = new System.Drawing.Size(72, 24);
			this.radioBar.TabIndex = 0;
			this.radioBar.TabStop = true;
			this.radioBar.Text = "Bar Chart";
			this.radioBar.CheckedChanged += new System.EventHandler(this.radioBar_CheckedChanged);
			// 
			// chart
			// 
			this.chart.AxisY.Gridlines = true;
			this.chart.BackColor = System.Drawing.SystemColors.Control;
			this.chart.Border = false;
			this.chart.BorderColor = System.Drawing.Color.FromArgb(((System.Byte)(69)), ((System.Byte)(69)), ((System.Byte)(69)));
			this.chart.Dock = System.Windows.Forms.DockStyle.Fill;
			this.chart.Font = new System.Drawing.Font("Arial", 8F);
			this.chart.InsideColor = System.Drawing.Color.White;
			this.chart.Location = new System.Drawing.Point(0, 0);
			this.chart.MarkerShape = SoftwareFX.ChartFX.Lite.MarkerShape.None;
			this.chart.Name = "chart";
			this.chart.NSeries = 1;
			this.chart.NValues = 4;
			this.chart.PointLabels = true;
			this.chart.Size = new System.Drawing.Size(592, 320);
			this.chart.TabIndex = 1;
			this.chart.Tag = "";
			// 
			// statusBar
			// 
			this.statusBar.Location = new System.Drawing.Point(0, 392);
			this.statusBar.Name = "statusBar";
			this.statusBar.Panels.AddRange(new System.Windows.Forms.StatusBarPanel[] {
																						 this.statusBarPanel1});
			this.statusBar.ShowPanels = true;
			this.statusBar.Size = new System.Drawing.Size(592, 22);
			this.statusBar.TabIndex = 2;
			// 
			// statusBarPanel1
			// 
			this.statusBarPanel1.Alignment = System.Windows.Forms.HorizontalAlignment.Center;
			this.statusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring;
			this.statusBarPanel1.Text = "Simple Chart for StockBoy 2000";
			this.statusBarPanel1.Width = 576;
			// 
			// WinForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(592, 414);
			this.Controls.Add(this.chart);
			this.Controls.Add(this.panel1);
			this.Controls.Add(this.statusBar);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MinimumSize = new System.Drawing.Size(600, 440);
			this.Name = "WinForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Simple Chart";
			this.TopMost = true;
			this.Load += new System.EventHandler(this.WinForm_Load);
			this.panel1.ResumeLayout(false);
			this.groupBox1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.statusBarPanel1)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

	}
}
