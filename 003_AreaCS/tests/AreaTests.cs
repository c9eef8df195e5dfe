/*
 * Drives the area-counting form through reflection and simulated input, then checks the listed
 * counts, the status bar, saving and opening, and the inside rule. Mouse raises the picture box's
 * MouseDown handlers directly. Pump runs the message loop until a condition holds, failing after
 * five seconds. Dialogs are modal and block the menu click, so OnForm and Answer arm a timer
 * before the click; the timer's ticks run inside the dialog's own loop and fill it in. Counting
 * runs in the background, so tests wait for the list rather than reading it at once.
 */
using System;
using System.Collections;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization.Formatters.Binary;
using System.Threading;
using System.Windows.Forms;
using AreaCS;
using AreasCS;
using Xunit;

public class AreaTests
{
	const BindingFlags Private = BindingFlags.NonPublic | BindingFlags.Instance;

	/// <summary>
	/// Reads a private instance field by name; a wrong name leaves GetField null and the call
	/// throws.
	/// </summary>
	static object Field(object o, string name)
	{
		return o.GetType().GetField(name, Private).GetValue(o);
	}

	static void Pump(Func<bool> until)
	{
		var sw = Stopwatch.StartNew();
		while (!until())
		{
			Assert.True(sw.ElapsedMilliseconds < 5000, "timed out");
			// DoEvents lets queued messages and posted updates from the counting run before the
			// condition is checked again.
			Application.DoEvents();
			Thread.Sleep(10);
		}
	}

	static string[] Rows(frmMain frm)
	{
		// The list lives on the form held in frmMain's AreaForm field, not on frmMain itself.
		return ((ListBox)Field(Field(frm, "AreaForm"), "lstBoxAreas")).Items.Cast<string>().ToArray();
	}

	static void Mouse(frmMain frm, MouseButtons button, int x, int y)
	{
		// OnMouseDown is protected, so it is called by reflection to reach the handlers without
		// real mouse input.
		typeof(Control).GetMethod("OnMouseDown", Private)
			.Invoke(Field(frm, "pictBox"), new object[] { new MouseEventArgs(button, 1, x, y, 0) });
	}

	// Left clicks at each point, a right click to close, then waits for the count to be listed.
	static void Draw(frmMain frm, params int[] xy)
	{
		for (int i = 0; i < xy.Length; i += 2)
			Mouse(frm, MouseButtons.Left, xy[i], xy[i + 1]);
		Mouse(frm, MouseButtons.Right, 0, 0);
		// Read after the right click, so n counts the shape just closed, and the wait covers its
		// row.
		int n = frm.theAreas.Count;
		Pump(() => Rows(frm).Length == n && !Rows(frm)[n - 1].EndsWith("計算中"));
	}

	// Acts once on the last open form that matches, from inside whatever modal loop is running.
	static void OnForm(Func<Form, bool> match, Action<Form> act)
	{
		var timer = new System.Windows.Forms.Timer { Interval = 100 };
		timer.Tick += (s, e) =>
		{
			// LastOrDefault picks the most recently opened match, which is the modal one in front.
			Form form = Application.OpenForms.Cast<Form>().LastOrDefault(match);
			if (form == null)
				return;
			// Stopping before acting makes act run once; with no match the timer keeps ticking
			// every 100 ms and has no time limit.
			timer.Stop();
			act(form);
		};
		timer.Start();
	}

	// Answers the next file dialog: the file name, or Cancel for null.
	static void Answer(string file)
	{
		// Any open form other than the two application forms is taken to be the file dialog.
		OnForm(f => !(f is frmMain || f is frmArea), dlg =>
		{
			if (file == null)
				dlg.CancelButton.PerformClick();
			else
			{
				// The name is typed into whichever control has focus when the dialog opens.
				dlg.ActiveControl.Text = file;
				dlg.AcceptButton.PerformClick();
			}
		});
	}

	static void Click(frmMain frm, string item)
	{
		((MenuItem)Field(frm, item)).PerformClick();
	}

	static void Dialog(frmMain frm, string item, string file)
	{
		// The answer is armed first because Click does not return until the dialog closes.
		Answer(file);
		Click(frm, item);
	}

	static frmMain Show()
	{
		var frm = new frmMain();
		frm.Show();
		return frm;
	}

	static string StatusText(frmMain frm)
	{
		return ((StatusBar)Field(frm, "statBar")).Text;
	}

	// Triangle (20,20),(30,20),(20,30): rows 21..29 hold 8+7+...+0 = 36 points; the square
	// holds 9x9. Points on the edges, the top and bottom rows included, are not counted.
	static readonly string[] Counted = { "1番目の図形の面積=36", "2番目の図形の面積=81" };

	static void DrawTwo(frmMain frm)
	{
		Mouse(frm, MouseButtons.Left, 20, 20);
		// A row marked as still counting appears on the first left click, before the shape is
		// closed.
		Assert.Equal(new[] { "1番目の図形の面積=計算中" }, Rows(frm));
		Draw(frm, 30, 20, 20, 30);
		Draw(frm, 50, 20, 60, 20, 60, 30, 50, 30);
	}

	[Fact]
	public void DrawnShapesAreCountedAndListed()
	{
		var frm = Show();
		DrawTwo(frm);
		Assert.Equal(new[] { new Point(50, 20), new Point(60, 20), new Point(60, 30), new Point(50, 30) },
			((Area)frm.theAreas[1]).XYs.Cast<Point>());
		Assert.Equal(Counted, Rows(frm));
		Assert.Equal("計算完了", StatusText(frm));
		frm.Close();
	}

	[Fact]
	public void NewClearsShapesAndList()
	{
		var frm = Show();
		Draw(frm, 20, 20, 30, 20, 20, 30);
		Click(frm, "mnuFileNew");
		Assert.Empty(frm.theAreas);
		Assert.Empty(Rows(frm));
		frm.Close();
	}

	[Fact]
	public void SaveAsThenOpenBringsShapesBack()
	{
		var frm = Show();
		DrawTwo(frm);
		string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".csd");
		Dialog(frm, "mnuFileSaveAs", file);
		Assert.True(File.Exists(file));
		Click(frm, "mnuFileNew");
		Dialog(frm, "mnuFileOpen", file);
		Assert.Equal("AreaCS - " + file, frm.Text);
		// Vertex counts show the shapes came back intact: 3 for the triangle, 4 for the square.
		Assert.Equal(new[] { 3, 4 }, frm.theAreas.Cast<Area>().Select(a => a.GetPoints()));
		// Counts are worked out again after opening, so the list fills in asynchronously.
		Pump(() => StatusText(frm) == "計算完了" && Rows(frm).SequenceEqual(Counted));
		frm.Close();
	}

	[Fact]
	public void OpenRefusesOtherTypesAndCancelChangesNothing()
	{
		var frm = Show();
		Draw(frm, 20, 20, 30, 20, 20, 30);
		string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".csd");
		// Both dialogs are cancelled, so no file is written and the title and the one shape stay
		// as they were.
		Dialog(frm, "mnuFileSaveAs", null);
		Dialog(frm, "mnuFileOpen", null);
		Assert.False(File.Exists(file));
		Assert.Equal("AreaCS", frm.Text);
		Assert.Single(frm.theAreas);
		Assert.Equal(new[] { "1番目の図形の面積=36" }, Rows(frm));
		using (var strm = File.Create(file))
			new BinaryFormatter().Serialize(strm, new ArrayList { new ArrayList { new Rectangle(1, 2, 3, 4) } });
		string shown = null;
		// Armed before opening, this catches the error box shown while the open is handled and
		// reads its private text.
		OnForm(f => f.GetType().Name == "MessageBoxForm", box =>
		{
			shown = (string)Field(box, "msgbox_text");
			box.Close();
		});
		Dialog(frm, "mnuFileOpen", file);
		Assert.StartsWith("ファイルを読み込めません: ", shown);
		// A failed open still leaves the shape list empty and the title without a file name.
		Assert.Empty(frm.theAreas);
		Assert.Equal("AreaCS", frm.Text);
		frm.Close();
	}

	[Fact]
	public void ExitClosesTheWindow()
	{
		var frm = Show();
		Click(frm, "mnuFileExit");
		// Exit disposes the form before PerformClick returns.
		Assert.True(frm.IsDisposed);
	}

	static bool IsInside(Area area, int x, int y)
	{
		return (bool)typeof(Area).GetMethod("IsInside", Private).Invoke(area, new object[] { x, y });
	}

	[Fact]
	public void InsideRuleOnADiamond()
	{
		// The constructor takes the first vertex; the diamond is (5,0),(10,5),(5,10),(0,5).
		var diamond = new Area(5, 0);
		diamond.AddPoint(10, 5);
		diamond.AddPoint(5, 10);
		diamond.AddPoint(0, 5);
		Assert.True(IsInside(diamond, 5, 5));   // row 5 holds two vertices, each counted once
		// (4,2) is 1 across and 3 down from the centre, a distance of 4, inside the bound of 5.
		Assert.True(IsInside(diamond, 4, 2));
		Assert.False(IsInside(diamond, 20, 5));
		Assert.False(IsInside(diamond, 7, 2));  // on the edge (5,0)-(10,5)
		Assert.False(IsInside(diamond, 7, 0));  // beside the top vertex, which both edges cross
		Assert.False(IsInside(diamond, 7, 10)); // beside the bottom vertex, which neither edge crosses
	}

	[Fact]
	public void OneVertexDrawsNothing()
	{
		var bmp = new Bitmap(20, 20);
		new Area(5, 5).Draw(Graphics.FromImage(bmp), Pens.Black);
		// A new Bitmap starts all zero, so a zero pixel means nothing was drawn at the single
		// vertex.
		Assert.Equal(0, bmp.GetPixel(5, 5).ToArgb());
	}

	[Fact]
	public void CalcCompleteCarriesTheCountWithIsDoneSet()
	{
		var square = new Area(0, 0);
		square.AddPoint(10, 0);
		square.AddPoint(10, 10);
		square.AddPoint(0, 10);
		// A deserialized copy is counted the same way.
		var stream = new MemoryStream();
		new BinaryFormatter().Serialize(stream, square);
		stream.Position = 0;
		square = (Area)new BinaryFormatter().Deserialize(stream);
		int count = -1;
		bool done = false;
		square.CalcComplete += (s, e) => { count = ((CalculatedEventArgs)e).PolyArea; done = ((Area)s).IsDone(); };
		// The asserts come straight after CalcArea, so the test needs CalcComplete raised before
		// it returns. The 10x10 square leaves 9x9 = 81 points off its edges.
		square.CalcArea();
		Assert.Equal(81, count);
		Assert.True(done);
	}
}
