/*
 * Shows a tool window that lists the area of each shape, placed against the right edge of its
 * owner. DispAreas reads the owner's theAreas list, so an frmMain must be set as Owner before this
 * form loads or lists anything. A shape whose calculation has not finished is listed with a
 * "calculating" label instead of a number.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using AreasCS;

namespace AreaCS
{
	//図形のリストを表示するフォーム
	
	public class frmArea : System.Windows.Forms.Form
	{
		private System.Windows.Forms.ListBox lstBoxAreas;
		private System.ComponentModel.Container components = null;

		public frmArea()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();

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
		#region Windows フォーム デザイナで生成されたコード 
		private void InitializeComponent()
		{
			this.lstBoxAreas = new System.Windows.Forms.ListBox();
			this.SuspendLayout();
			// 
			// lstBoxAreas
			// 
			this.lstBoxAreas.Dock = System.Windows.Forms.DockStyle.Top;
			this.lstBoxAreas.ItemHeight = 12;
			this.lstBoxAreas.Name = "lstBoxAreas";
			this.lstBoxAreas.Size = new System.Drawing.Size(340, 208);
			this.lstBoxAreas.TabIndex = 0;
			// 
			// frmArea
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 12);
			this.ClientSize = new System.Drawing.Size(340, 209);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {this.lstBoxAreas});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmArea";
			this.Text = "図形のプロパティ";
			this.Load += new System.EventHandler(this.Prop_Load);
			this.ResumeLayout(false);

		}
		#endregion
		
		private void Prop_Load(object sender, System.EventArgs e)
		{
			lstBoxAreas.Items.Clear();
			// Owner must already be set here; for example, an owner at Left 50 and Width 400 puts
			// this window at Left 450.
			this.Left = this.Owner.Left + this.Owner.Width;
			this.Top = this.Owner.Top;
		}
		
		public void ListClear(){
			lstBoxAreas.Items.Clear();
		}
		
		public void DispAreas(){
			frmMain mainForm = (frmMain)this.Owner;
			// An empty list returns before clearing, so the old entries stay until ListClear is
			// called.
			if ( mainForm.theAreas.Count <1 )
				return;
			IEnumerator	itor = mainForm.theAreas.GetEnumerator();
			Area theArea;
			// i starts at -1 and is incremented before use, so the first shape is numbered 1.
			int i = -1;
			lstBoxAreas.Items.Clear();
			while ( itor.MoveNext()){
				i++;
				theArea = (Area)itor.Current;
				string str1 = (i+1).ToString()+"番目の図形の面積=";
				// IsDone stays false until CalcArea has finished counting this shape.
				if ( theArea.IsDone() )
					lstBoxAreas.Items.Add( str1 +theArea.GetArea().ToString() );
				else
					lstBoxAreas.Items.Add( str1 +"計算中" );
			}
		}
	}

}
