/*
 * A stopwatch window: the start/stop button toggles bStart and a 10 ms form timer, and each tick
 * shows the time since dtStart as mm:ss.fff. Stopping leaves the last reading shown and enables
 * Clear, which resets dtStart and the label; Clear is disabled while running.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace StpWatchCS
{
	/// <summary>
	/// frmStpWatch の概要の説明です。
	/// </summary>
	public class frmStpWatch : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Button btnOnOff;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Timer timer1;
		private System.Windows.Forms.Button btnClear;
		/// <summary>
		/// 必要なデザイナ変数です。
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		private bool	bStart = false;
		private DateTime	dtStart = new System.DateTime ();
		
		public frmStpWatch()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();
		}

		/// <summary>
		/// 使用されているリソースに後処理を実行します。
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
			this.btnOnOff = new System.Windows.Forms.Button();
			this.label1 = new System.Windows.Forms.Label();
			this.timer1 = new System.Windows.Forms.Timer(this.components);
			this.btnClear = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// btnOnOff
			// 
			this.btnOnOff.Location = new System.Drawing.Point(108, 8);
			this.btnOnOff.Name = "btnOnOff";
			this.btnOnOff.Size = new System.Drawing.Size(84, 24);
			this.btnOnOff.TabIndex = 0;
			this.btnOnOff.Text = "btnOnOff";
			this.btnOnOff.Click += new System.EventHandler(this.btnOnOff_Click);
			// 
			// label1
			// 
			this.label1.Font = new System.Drawing.Font("MS UI Gothic", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label1.Location = new System.Drawing.Point(8, 8);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(92, 24);
			this.label1.TabIndex = 1;
			this.label1.Text = "label1";
			// 
			// timer1
			// 
			this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
			// 
			// btnClear
			// 
			this.btnClear.Location = new System.Drawing.Point(200, 8);
			this.btnClear.Name = "btnClear";
			this.btnClear.Size = new System.Drawing.Size(84, 24);
			this.btnClear.TabIndex = 2;
			this.btnClear.Text = "ｸﾘｱ(&C)";
			this.btnClear.Click += new System.EventHandler(this.btnClear_Click);
			// 
			// frmStpWatch
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 12);
			this.ClientSize = new System.Drawing.Size(290, 35);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.btnClear,
																		  this.label1,
																		  this.btnOnOff});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
			this.MaximizeBox = false;
			this.Name = "frmStpWatch";
			this.Text = "ｽﾄｯﾌﾟｳｫｯﾁ";
			this.Load += new System.EventHandler(this.frmStpWatch_Load);
			this.ResumeLayout(false);

		}
		#endregion

		private void frmStpWatch_Load(object sender, System.EventArgs e)
		{
			btnOnOff.Text = "ｽﾀｰﾄ(&S)";
			bStart = false;
			label1.Text = "00:00.000";
			dtStart = DateTime.Now;
			btnClear.Enabled = false;
		}

		private void btnOnOff_Click(object sender, System.EventArgs e)
		{
			if (bStart)
			{
				btnOnOff.Text = "ｽﾀｰﾄ(&S)";
				timer1.Enabled = false;
				bStart = false;
				btnClear.Enabled = true;
				
			}
			else
			{
				btnOnOff.Text = "ｽﾄｯﾌﾟ(&S)";
				btnClear.Enabled = false;
				// Each start measures from now, so a stop followed by a start begins again at zero
				// instead of resuming.
				dtStart = DateTime.Now;
				timer1.Interval = 10;
				timer1.Enabled = true;
				bStart = true;
			}
		}

		private void btnClear_Click(object sender, System.EventArgs e)
		{
			dtStart = DateTime.Now;
			label1.Text = "00:00.000";
		}
		
		private void timer1_Tick(object sender, System.EventArgs e)
		{
			DateTime	dtTemp = new System.DateTime();
			dtTemp = DateTime.Now;
			System.TimeSpan	ts = dtTemp - dtStart;
			
			string	strMin, strSec, strMSec;
			
			// Left-pads by prefixing zeros and keeping the last characters: 7 seconds gives "007"
			// then "07", 45 ms gives "00045" then "045". Minutes is the minute component only, so
			// hours are not shown.
			strMin = "00" + ts.Minutes.ToString().Trim();
			strMin = strMin.Substring(strMin.Length-2, 2);
			
			strSec = "00" + ts.Seconds.ToString().Trim();
			strSec = strSec.Substring(strSec.Length-2, 2);
			
			strMSec = "000" + ts.Milliseconds.ToString().Trim();
			strMSec = strMSec.Substring(strMSec.Length-3, 3);

			label1.Text = strMin + ":" + strSec + "." + strMSec;
		}
		
	}
}
