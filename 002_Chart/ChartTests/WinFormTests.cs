using System;
using System.IO;
using System.Windows.Forms;
using SoftwareFX.ChartFX.Lite;
using Xunit;
using WinForm = Chart.WinForm;

public class WinFormTests
{
	private static Action Start(params string[] lines)
	{
		File.WriteAllLines("CHART.DAT", lines);
		return Ui.Main(typeof(WinForm), "chart.dat");
	}

	private static SoftwareFX.ChartFX.Lite.Chart Chart(Form form)
	{
		return Ui.Field<SoftwareFX.ChartFX.Lite.Chart>(form, "chart");
	}

	[Fact]
	public void StartShowsTheDataFileAsAChart()
	{
		Ui.Run(Start("Title=Sales", "subtitle=Fiscal year", "LEGEND=Units", "Type=pie", "DataCount=3", "Data1=12.5", "tag1=North", "DATA2=20", "TAG2=South", "Data3=7", "Tag3=West"),
			form =>
			{
				SoftwareFX.ChartFX.Lite.Chart chart = Chart(form);
				Assert.Equal("Sales", form.Text);
				Assert.Equal("Sales", chart.Titles[0].Text);
				Assert.Equal("Fiscal year", Ui.Field<StatusBarPanel>(form, "statusBarPanel1").Text);
				Assert.Equal("Units", chart.AxisY.Title.Text);
				Assert.True(Ui.Field<RadioButton>(form, "radioPie").Checked);
				Assert.Equal(Gallery.Pie, chart.Gallery);
				Assert.Equal(3, chart.NValues);
				Assert.Equal(new[] { 12.5, 20, 7 }, new[] { chart.Value[0, 0], chart.Value[0, 1], chart.Value[0, 2] });
				Assert.Equal(new[] { "North", "South", "West" }, new[] { chart.Legend[0], chart.Legend[1], chart.Legend[2] });
				form.Close();
			});
	}

	[Fact]
	public void ButtonsSwitchTheGalleryAndSettings()
	{
		Ui.Run(Start("TITLE=Sales", "DATA1=1", "TAG1=A"),
			form =>
			{
				SoftwareFX.ChartFX.Lite.Chart chart = Chart(form);
				Assert.Equal(Gallery.Bar, chart.Gallery);
				foreach (Tuple<string, Gallery> button in new[] { Tuple.Create("radioLine", Gallery.Lines), Tuple.Create("radioPie", Gallery.Pie), Tuple.Create("radioArea", Gallery.Area), Tuple.Create("radioBar", Gallery.Bar) })
				{
					Ui.Field<RadioButton>(form, button.Item1).PerformClick();
					Assert.Equal(button.Item2, chart.Gallery);
				}
				CheckBox threeD = Ui.Field<CheckBox>(form, "checkbox3D"), grid = Ui.Field<CheckBox>(form, "checkboxGrid");
				threeD.Checked = true;
				grid.Checked = true;
				Assert.True(chart.Chart3D && chart.AxisX.Gridlines);
				threeD.Checked = false;
				grid.Checked = false;
				Assert.False(chart.Chart3D || chart.AxisX.Gridlines);
				form.Close();
			});
	}

	[Fact]
	public void MainRefusesAMissingFileAndNoArgument()
	{
		Ui.Run(Ui.Main(typeof(WinForm), "missing.dat"), Ui.Answer("Invalid Filename!  MISSING.DAT"));
		Ui.Run(Ui.Main(typeof(WinForm)), Ui.Answer("No file specified!\nUsage: \"sbchart.exe <file>\""));
	}

	[Fact]
	public void DataWithoutATagForEachValueOrWithoutValuesClosesTheProgram()
	{
		Ui.Run(Start("DATA1=1", "TAG1=A", "DATA2=2"));
		Ui.Run(Start("TITLE=Empty"));
	}
}
