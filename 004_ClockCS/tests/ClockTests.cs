/*
 * Opens the clock form and checks the painted face, the status time, the ten-second timer thread
 * with its beeps, the stopwatch form and Exit. Helpers read private fields by reflection and pump
 * the message loop until a condition holds or a timeout runs out. Beeps are caught by pointing
 * standard error at a temporary file with libc's dup and dup2.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using Xunit;

public class ClockTests
{
	static object Field(object o, string name)
	{
		return o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o);
	}

	static void Click(object form, string item)
	{
		((MenuItem)Field(form, item)).PerformClick();
	}

	static void Pump(Func<bool> until, int ms = 5000)
	{
		var sw = Stopwatch.StartNew();
		while (!until())
		{
			Assert.True(sw.ElapsedMilliseconds < ms, "timed out");
			Application.DoEvents();
			Thread.Sleep(10);
		}
	}

	static void Wait(int ms)
	{
		var sw = Stopwatch.StartNew();
		// The time limit is a second longer than the wait, so the wait itself never fails.
		Pump(() => sw.ElapsedMilliseconds >= ms, ms + 1000);
	}

	[DllImport("libc")] static extern int dup(int fd);
	[DllImport("libc")] static extern int dup2(int fd, int fd2);

	static ClockCS.frmMain Show()
	{
		var frm = new ClockCS.frmMain();
		frm.Show();
		return frm;
	}

	[Fact]
	public void TickPaintsFaceAndShowsTime()
	{
		var frm = Show();
		var bar = (StatusBar)Field(frm, "statBar");
		// Clearing the text first makes the wait prove the clock wrote it again.
		bar.Text = "";
		Pump(() => bar.Text != "");
		Assert.InRange(DateTime.Parse(bar.Text), DateTime.Now.AddSeconds(-2), DateTime.Now);
		// The hands start at the centre; the twelve o'clock mark spans 95%-100% of the radius above it.
		var pict = (PictureBox)Field(frm, "pictBox");
		var bmp = new Bitmap(pict.Width, pict.Height);
		pict.DrawToBitmap(bmp, new Rectangle(0, 0, pict.Width, pict.Height));
		int cx = pict.Width / 2, cy = pict.Height / 2;
		Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(cx, cy).ToArgb());
		// A pixel 97% of the way out along the radius of 0.9 × the smaller half-size is checked.
		// For a 200×200 box that is y = 100 − 87 = 13.
		Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(cx, cy - (int)(Math.Min(cx, cy) * 0.9 * 0.97)).ToArgb());
		frm.Close();
	}

	[Fact]
	public void TenSecondTimerBeepsAndReports()
	{
		string log = Path.GetTempFileName();
		// A copy of descriptor 2 is kept so standard error can be restored after the redirect.
		int saved = dup(2);
		var frm = Show();
		var bar = (StatusBar)Field(frm, "statBar");
		using (var file = new FileStream(log, FileMode.Create))
		{
			// The file handle is used as a descriptor number, so fd 2 writes into the log.
			dup2((int)file.SafeFileHandle.DangerousGetHandle(), 2);
			Click(frm, "mnuTimeThread");
			Pump(() => bar.Text.EndsWith("(10秒ﾀｲﾏｰ実行中)"));
			Form box = null;
			// The box comes up only after ten seconds, hence the 15-second limit.
			Pump(() => (box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "MessageBoxForm")) != null, 15000);
			dup2(saved, 2);
			Assert.Equal("10秒経過しました。", Field(box, "msgbox_text"));
			// The box is closed through Invoke, on the thread that owns it.
			box.Invoke((Action)box.Close);
		}
		Pump(() => Field(frm, "threadobj") == null);
		// The extra second gives the status text time to drop the running marker.
		Wait(1100);
		Assert.False(bar.Text.EndsWith("(10秒ﾀｲﾏｰ実行中)"));
		var beeps = File.ReadAllLines(log).Where(l => l.StartsWith("Beep(")).ToArray();
		// Nine short 440 Hz beeps are expected, then one long 880 Hz beep.
		Assert.Equal(Enumerable.Repeat("Beep(440, 100)", 9).Concat(new[] { "Beep(880, 1000)" }), beeps);
		frm.Close();
	}

	[Fact]
	public void StopwatchStartsStopsAndClears()
	{
		var frm = Show();
		Click(frm, "mnuTimeForm");
		var sw = Application.OpenForms.OfType<StpWatchCS.frmStpWatch>().Last();
		var label = (Label)Field(sw, "label1");
		var onOff = (Button)Field(sw, "btnOnOff");
		var clear = (Button)Field(sw, "btnClear");
		Func<TimeSpan> shown = () => TimeSpan.ParseExact(label.Text, @"mm\:ss\.fff", null);
		Assert.Equal("00:00.000", label.Text);
		onOff.PerformClick();
		Wait(300);
		// Clear is disabled while running and enabled once stopped.
		Assert.False(clear.Enabled);
		onOff.PerformClick();
		string stopped = label.Text;
		Assert.InRange(shown(), TimeSpan.FromMilliseconds(200), TimeSpan.FromSeconds(2));
		Wait(200);
		// The reading stays fixed while stopped.
		Assert.Equal(stopped, label.Text);
		Assert.True(clear.Enabled);
		clear.PerformClick();
		Assert.Equal("00:00.000", label.Text);
		// Start counts from its own click, not from the Clear before it.
		Wait(600);
		onOff.PerformClick();
		Pump(() => label.Text != "00:00.000");
		// After Clear and a 600 ms wait, a reading under 500 ms shows timing starts at the Start
		// click.
		Assert.True(shown() < TimeSpan.FromMilliseconds(500), label.Text);
		sw.Close();
		frm.Close();
	}

	[Fact]
	public void ExitClosesAndEndsTimerThread()
	{
		var frm = Show();
		Click(frm, "mnuTimeThread");
		var thread = (Thread)Field(frm, "threadobj");
		Assert.True(thread.IsAlive);
		Click(frm, "mnuFileExit");
		Assert.True(frm.IsDisposed);
		// Exit must end the timer thread before PerformClick returns.
		Assert.False(thread.IsAlive);
	}
}
