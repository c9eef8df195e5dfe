/*
 * Shows an analog clock in a picture box, repainted once a second by a form timer, with the
 * current time in the status bar. Menu items start a ten-second Counter on a worker thread or open
 * a stopwatch window. The thread reference is shared by several handlers: paint reads it to add a
 * running note, tick clears it once the thread has finished, and closing stops it.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Threading;
using WrldClckCS;

namespace ClockCS
{
	/// <summary>
	/// frmMain の概要の説明です。
	/// </summary>
	public class frmMain : System.Windows.Forms.Form
	{
		private System.Windows.Forms.MainMenu mainMenu1;
		private System.Windows.Forms.MenuItem mnuFile;
		private System.Windows.Forms.MenuItem mnuFileExit;
		private System.Windows.Forms.MenuItem mnuTime;
		private System.Windows.Forms.MenuItem mnuTimeThread;
		private System.Windows.Forms.MenuItem mnuTimeForm;
		private System.Windows.Forms.Timer timer1;
		private System.Windows.Forms.PictureBox pictBox;
		private System.Windows.Forms.StatusBar statBar;
		private System.ComponentModel.IContainer components;

		private WrldClckCS.Counter	counter;
		private Thread	threadobj;

		public frmMain()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();
		}
	
		/// <summary>
		/// 使用中のリソースをすべてクリーンアップします。
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows フォーム デザイナで生成されたコード 
		/// <summary>
		/// デザイナ サポートに必要なメソッドです。このメソッドの内容を
		/// コード エディタで変更しないでください。
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.mainMenu1 = new System.Windows.Forms.MainMenu();
			this.mnuFile = new System.Windows.Forms.MenuItem();
			this.mnuFileExit = new System.Windows.Forms.MenuItem();
			this.mnuTime = new System.Windows.Forms.MenuItem();
			this.mnuTimeThread = new System.Windows.Forms.MenuItem();
			this.mnuTimeForm = new System.Windows.Forms.MenuItem();
			this.timer1 = new System.Windows.Forms.Timer(this.components);
			this.pictBox = new System.Windows.Forms.PictureBox();
			this.statBar = new System.Windows.Forms.StatusBar();
			this.SuspendLayout();
			// 
			// mainMenu1
			// 
			this.mainMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					  this.mnuFile,
																					  this.mnuTime});
			// 
			// mnuFile
			// 
			this.mnuFile.Index = 0;
			this.mnuFile.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					this.mnuFileExit});
			this.mnuFile.Text = "ﾌｧｲﾙ(&F)";
			// 
			// mnuFileExit
			// 
			this.mnuFileExit.Index = 0;
			this.mnuFileExit.Text = "終了(&X)";
			this.mnuFileExit.Click += new System.EventHandler(this.mnuFileExit_Click);
			// 
			// mnuTime
			// 
			this.mnuTime.Index = 1;
			this.mnuTime.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					this.mnuTimeThread,
																					this.mnuTimeForm});
			this.mnuTime.Text = "計時(&S)";
			// 
			// mnuTimeThread
			// 
			this.mnuTimeThread.Index = 0;
			this.mnuTimeThread.Text = "10秒ﾀｲﾏｰ(&T)";
			this.mnuTimeThread.Click += new System.EventHandler(this.mnuTimeThread_Click);
			// 
			// mnuTimeForm
			// 
			this.mnuTimeForm.Index = 1;
			this.mnuTimeForm.Text = "ｽﾄｯﾌﾟｳｫｯﾁ(&S)";
			this.mnuTimeForm.Click += new System.EventHandler(this.mnuTimeForm_Click);
			// 
			// timer1
			// 
			this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
			// 
			// pictBox
			// 
			this.pictBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.pictBox.Name = "pictBox";
			this.pictBox.Size = new System.Drawing.Size(292, 224);
			this.pictBox.TabIndex = 0;
			this.pictBox.TabStop = false;
			this.pictBox.Paint += new System.Windows.Forms.PaintEventHandler(this.pictBox_Paint);
			// 
			// statBar
			// 
			this.statBar.Location = new System.Drawing.Point(0, 225);
			this.statBar.Name = "statBar";
			this.statBar.Size = new System.Drawing.Size(292, 16);
			this.statBar.TabIndex = 1;
			this.statBar.Text = "statBar";
			// 
			// frmMain
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 12);
			this.ClientSize = new System.Drawing.Size(292, 241);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.statBar,
																		  this.pictBox});
			this.Menu = this.mainMenu1;
			this.Name = "frmMain";
			this.Text = "ClockCS";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.frmMain_Closing);
			this.Load += new System.EventHandler(this.frmMain_Load);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// アプリケーションのメイン エントリ ポイントです。
		/// </summary>
		[STAThread]
		static void Main() 
		{
			Application.Run(new frmMain());
		}

		private void frmMain_Load(object sender, System.EventArgs e)
		{
			pictBox.BackColor = Color.White;
			// One-second ticks drive the repaint; the timer is enabled only here, after the form
			// has loaded.
			timer1.Interval = 1000;
			timer1.Enabled = true;
			statBar.Text = "";
		}

		private void pictBox_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			Graphics	g = e.Graphics;

			Point cp = new Point();		// 界中心点
			double r;		// 半径
	
			cp.X = pictBox.Width / 2;
			cp.Y = pictBox.Height / 2;
			// Radius is 90% of the smaller half-dimension so the face fits; for the 292x224 box,
			// centre (146,112) gives r = 100.8.
			r = cp.Y * 0.9;
			if (cp.Y > cp.X)
				r = cp.X * 0.9;
			
			// ------------- 目盛り線 ---------------
			Pen	penW = new Pen(Color.Black, 1);
			Pen	penM = new Pen(Color.Black, 2);
			Pen	penL = new Pen(Color.Black, 3);
			
			// 大きな目盛り
			for (int i=0; i<12; i++) 
			{
				// Angle is i/12 of a turn; x uses sin and y subtracts cos because screen y grows
				// downward, so i = 0 points up and angles run clockwise. Ticks run from 0.95r to
				// r, thicker at 12, 3, 6 and 9.
				int	sx = (int)(cp.X + r * 0.95 * Math.Sin(Math.PI * 2 * i / 12));
				int	sy = (int)(cp.Y - r * 0.95 * Math.Cos(Math.PI * 2 * i / 12));
				
				int	ex = (int)(cp.X + r * Math.Sin(Math.PI * 2 * i / 12));
				int	ey = (int)(cp.Y - r * Math.Cos(Math.PI * 2 * i / 12));
				
				if(i % 3 == 0)
				{
					g.DrawLine(penL, sx, sy, ex, ey);
				}
				else
				{
					g.DrawLine(penW, sx, sy, ex, ey);
				}
			}

			// ------------ 時間を表示 -------------
			
			DateTime t = DateTime.Now;
			statBar.Text = t.ToString();
			
			if (threadobj != null)
			{
				if (threadobj.IsAlive)
					statBar.Text = t.ToString() + "(10秒ﾀｲﾏｰ実行中)";
			}
			
			int h = t.Hour;
			int m = t.Minute;
			int s = t.Second;

			// 時針・分針・秒針
			double radHour = Math.PI * 2 * (h + (double)m / 60) / 12;
			int	hx = (int)(cp.X + r * 0.5 * Math.Sin(radHour));
			int	hy = (int)(cp.Y - r * 0.5 * Math.Cos(radHour));
			g.DrawLine(penL, cp.X, cp.Y, hx, hy);
			
			double radMin = Math.PI * 2 * (m + (double)s / 60) / 60;
			int mx = (int)(cp.X + r * 0.7 * Math.Sin(radMin));
			int my = (int)(cp.Y - r * 0.7 * Math.Cos(radMin));
			g.DrawLine(penM, cp.X, cp.Y, mx, my);
			
			// The second hand moves in whole steps only, unlike the hour and minute hands.
			double radSecond = Math.PI * 2 * s / 60;
			int sx2 = (int)(cp.X + r * 0.85 * Math.Sin(radSecond));
			int sy2 = (int)(cp.Y - r * 0.85 * Math.Cos(radSecond));
			g.DrawLine(penW, cp.X, cp.Y, sx2, sy2);
			penW.Dispose();
			penM.Dispose();
			penL.Dispose();

		}

		private void timer1_Tick(object sender, System.EventArgs e)
		{
			// Update after Invalidate repaints at once rather than waiting for the message queue.
			pictBox.Invalidate();
			pictBox.Update();
			if (threadobj != null)
			{
				// Once the count has finished the reference is cleared, so the paint handler stops
				// adding the running note.
				if (threadobj.IsAlive == false)
				{
					threadobj.Abort();
					threadobj.Join();
					threadobj = null;
				}
			}
		}

		private void mnuTimeThread_Click(object sender, System.EventArgs e)
		{
			counter = new WrldClckCS.Counter();
			threadobj = new Thread(new ThreadStart(counter.Count));
			threadobj.Start();
		}

		private void mnuTimeForm_Click(object sender, System.EventArgs e)
		{
			StpWatchCS.frmStpWatch	frm = new StpWatchCS.frmStpWatch();
			frm.Show();
		}

		private void mnuFileExit_Click(object sender, System.EventArgs e)
		{
			this.Close(); 	
		}

		private void frmMain_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// A thread made with new Thread is a foreground thread, so without stopping and
			// joining it here the process would keep running after the window closes until the
			// count ends.
			if (threadobj != null)
			{
				threadobj.Abort();
				threadobj.Join();
				threadobj = null;
			}
		}
	}
}
