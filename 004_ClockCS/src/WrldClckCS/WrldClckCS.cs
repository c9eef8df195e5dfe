/*
 * Counter.Count blocks for about ten seconds, polling the clock in a loop and calling the kernel32
 * Beep import at 440 Hz once a second, then beeps at 880 Hz for one second and shows a message
 * box.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace WrldClckCS
{
	public class Win32
	{
		[DllImport("kernel32.dll")]
		public static extern Boolean Beep(Int32 freq,Int32 duration);
	}

	public class Counter
	{
		public Counter()
		{
		}

		public void Count()
		{
			DateTime	dtStart;
			DateTime	dtEnd;
			DateTime	dtNextBeep;
			
			dtStart = DateTime.Now;
			dtEnd = dtStart.AddSeconds(10);
			dtNextBeep = dtStart.AddSeconds(1);
			
			while(true)
			{
				long	nowTicks = DateTime.Now.Ticks;
				
				// The end check comes first, so a beep due at the ten-second mark is skipped;
				// beeps sound at 1 to 9 seconds.
				if (dtEnd.Ticks < nowTicks)
					break;

				if(dtNextBeep.Ticks < nowTicks)
				{
					Win32.Beep(440, 100);
					dtNextBeep = dtNextBeep.AddSeconds(1);
				}
			}
			
			Win32.Beep(880, 1000);
			MessageBox.Show("10秒経過しました。");
		}
	}
}
