/*
 * Lets the user draw polygons with the mouse, keeps them in theAreas, and hands each finished
 * polygon to its own thread, which counts its area. frmMain_Load creates theAreas and the frmArea
 * list window before InitDraw, because the handlers and InitDraw use both of them. Left clicks add
 * vertices and draw a rubber-band line to the cursor. A right click closes the shape and starts
 * its calculation. Each CalcComplete event updates the status bar and relists all areas. Files
 * store one point list per shape, written with BinaryFormatter and read back through a binder that
 * resolves only the types those lists need.
 */
using System;
using System.IO;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Threading;
using AreasCS;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;

namespace AreaCS
{

	public partial class frmMain : System.Windows.Forms.Form
	{
		private const string FileFilter= "csデータファイル(*.csd)|*.csd|すべて(*.*)|*.*";
		private const string DefaultExtension = "csd";
		private System.Windows.Forms.MainMenu mainMenu1;
		private System.Windows.Forms.MenuItem mnuFile;
		private System.Windows.Forms.MenuItem mnuFileExit;
		private System.Windows.Forms.PictureBox pictBox;
		private System.Windows.Forms.StatusBar statBar;
		private System.Windows.Forms.OpenFileDialog openFileDlg;
		private System.Windows.Forms.SaveFileDialog saveFileDlg;
		/// <summary>
		/// 0 means no shape is in progress and 1 means a shape is being drawn; both mouse handlers
		/// branch on this value.
		/// </summary>
		private int MouseStatus = 0;
		private System.Windows.Forms.MenuItem mnuFileNew;
		private System.Windows.Forms.MenuItem mnuFileOpen;
		private System.Windows.Forms.MenuItem mnuFileSaveAs;
		private frmArea AreaForm = null;
		/// <summary>
		/// This field is public because frmArea.DispAreas reads it. It holds Area objects in
		/// drawing order and stays null until Load runs.
		/// </summary>
		public ArrayList theAreas;
		private Area CurrentArea;
		/// <summary>
		/// StartPoint is the last fixed vertex. RubberPoint is the end of the rubber line now on
		/// screen, which is kept so that line can be erased.
		/// </summary>
		private Point StartPoint;
		private Point RubberPoint;
		private string CurFileName;
		private System.Windows.Forms.MenuItem mnuFileSpacer;
		private System.ComponentModel.Container components = null;

		public frmMain()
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
			this.mainMenu1 = new System.Windows.Forms.MainMenu();
			this.mnuFile = new System.Windows.Forms.MenuItem();
			this.mnuFileNew = new System.Windows.Forms.MenuItem();
			this.mnuFileOpen = new System.Windows.Forms.MenuItem();
			this.mnuFileSaveAs = new System.Windows.Forms.MenuItem();
			this.mnuFileSpacer = new System.Windows.Forms.MenuItem();
			this.mnuFileExit = new System.Windows.Forms.MenuItem();
			this.statBar = new System.Windows.Forms.StatusBar();
			this.pictBox = new System.Windows.Forms.PictureBox();
			this.openFileDlg = new System.Windows.Forms.OpenFileDialog();
			this.saveFileDlg = new System.Windows.Forms.SaveFileDialog();
			this.SuspendLayout();
			// 
			// mainMenu1
			// 
			this.mainMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {this.mnuFile});
			// 
			// mnuFile
			// 
			this.mnuFile.Index = 0;
			this.mnuFile.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {this.mnuFileNew,
			this.mnuFileOpen,
			this.mnuFileSaveAs,
			this.mnuFileSpacer,
			this.mnuFileExit});
			// 
			this.mnuFile.Text = "ﾌｧｲﾙ(&F)";
			// 
			// mnuFileNew
			// 
			this.mnuFileNew.Index = 0;
			this.mnuFileNew.Text = "新規作成(&N)";
			this.mnuFileNew.Click += new System.EventHandler(this.mnuFileNew_Click);
			// 
			// mnuFileOpen
			// 
			this.mnuFileOpen.Index = 1;
			this.mnuFileOpen.Text = "開く(&O)...";
			this.mnuFileOpen.Click += new System.EventHandler(this.mnuFileOpen_Click);
			// 
			// mnuFileSaveAs
			// 
			this.mnuFileSaveAs.Index = 2;
			this.mnuFileSaveAs.Text = "保存(&S)...";
			this.mnuFileSaveAs.Click += new System.EventHandler(this.mnuFileSaveAs_Click);
			// 
			// mnuFileSpacer
			// 
			this.mnuFileSpacer.Index = 3;
			this.mnuFileSpacer.Text = "-";
			// 
			// mnuFileExit
			// 
			this.mnuFileExit.Index = 4;
			this.mnuFileExit.Text = "終了(&X)";
			this.mnuFileExit.Click += new System.EventHandler(this.mnuFileExit_Click);
			// 
			// statBar
			// 
			this.statBar.Location = new System.Drawing.Point(0, 253);
			this.statBar.Name = "statBar";
			this.statBar.Size = new System.Drawing.Size(428, 24);
			this.statBar.TabIndex = 0;
			this.statBar.Text = "statBar";
			// 
			// pictBox
			// 
			this.pictBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.pictBox.Dock = System.Windows.Forms.DockStyle.Top;
			this.pictBox.Name = "pictBox";
			this.pictBox.Size = new System.Drawing.Size(428, 253);
			this.pictBox.TabIndex = 1;
			this.pictBox.TabStop = false;
			this.pictBox.Paint += new System.Windows.Forms.PaintEventHandler(this.pictBox_Paint);
			this.pictBox.MouseMove += new System.Windows.Forms.MouseEventHandler(this.pictBox_MouseMove);
			this.pictBox.MouseDown += new System.Windows.Forms.MouseEventHandler(this.pictBox_MouseDown);
			// 
			// saveFileDlg
			// 
			this.saveFileDlg.FileName = "doc1";
			// 
			// frmMain
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 12);
			this.ClientSize = new System.Drawing.Size(428, 277);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {this.pictBox,
			this.statBar});
			this.Menu = this.mainMenu1;
			this.Name = "frmMain";
			this.Text = "AreaCS";
			this.Load += new System.EventHandler(this.frmMain_Load);
			this.Activated += new System.EventHandler(this.frmMain_Activated);
			this.ResumeLayout(false);

		}
		#endregion

		[STAThread]
		static void Main() 
		{
			Application.Run(new frmMain());
		}

		private void frmMain_Load(object sender, System.EventArgs e)
		{
			theAreas = new ArrayList();
			statBar.Text = "";
			this.Left = 50;
			AreaForm = new frmArea();
			// Owner must be set before Show, because frmArea's Load positions the window against
			// Owner and DispAreas casts Owner to frmMain.
			AreaForm.Owner = this;
			AreaForm.Show();
			// Gives focus back to the main form after the tool window opens.
			this.Activate();
			InitDraw();
		}

		private void mnuFileExit_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		private void CurrentArea_CalcComplete(object sender, System.EventArgs e)
		{
			statBar.Text="計算完了";
			// CalcArea raises this through Area's event after it sets the done flag, so this shape
			// is now listed with its area.
			AreaForm.DispAreas();
		}

		private void pictBox_Paint(object sender, PaintEventArgs e)
		{
			if ( theAreas.Count < 1 )
				return;

			IEnumerator itor = theAreas.GetEnumerator();
			Area theArea;
			Pen pen;
			while(itor.MoveNext()){
				theArea = (Area)itor.Current;
				// A new pen is created and disposed for each shape; Draw skips any shape with
				// fewer than two points.
				pen = new Pen(Color.Black );
				theArea.Draw(e.Graphics, pen);
				pen.Dispose();
			}
		}

		private void pictBox_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if ( MouseStatus == 0 )
				return;
			Point p1 = new Point(e.X, e.Y);
			Graphics g = pictBox.CreateGraphics();
			// The previous rubber line is erased by redrawing it in the background colour, and
			// then the new one is drawn in white.
			Pen pen = new Pen(pictBox.BackColor, 1);
			g.DrawLine(pen, StartPoint, RubberPoint);
			RubberPoint = p1;
			Pen pen2 = new Pen(Color.White, 1);
			g.DrawLine(pen2, StartPoint, RubberPoint);
			pen2.Dispose();
			pen.Dispose();
			g.Dispose();
		}

		// 左クリックで頂点を追加し、右クリックで図形を閉じて別スレッドで面積を計算する
		private void pictBox_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			Point p1 = new Point(e.X, e.Y);
			if ( e.Button == MouseButtons.Left ){
				if ( MouseStatus == 0 ){
					// The first left click creates the Area with this vertex, subscribes to its
					// event, and lists it at once, so it shows as still calculating.
					CurrentArea = new Area(e.X, e.Y);
					CurrentArea.CalcComplete += new EventHandler(CurrentArea_CalcComplete);
					theAreas.Add(CurrentArea);
					MouseStatus = 1;
					AreaForm.DispAreas();
				}
				else {
					// Each later left click adds a vertex and draws a permanent black edge from
					// the previous vertex.
					CurrentArea.AddPoint(e.X, e.Y);
					Graphics g = pictBox.CreateGraphics();
					Pen pen = new Pen(Color.Black);
					g.DrawLine(pen, StartPoint, p1);
					pen.Dispose();
					g.Dispose();
				}
				// Both points are reset so the next rubber line starts from this vertex.
				StartPoint = p1;
				RubberPoint = p1;
			}
			else if ( e.Button == MouseButtons.Right && MouseStatus != 0 ){
				// A right click with no shape in progress does nothing. Refresh repaints every
				// shape as a closed polygon, which removes the rubber line.
				MouseStatus = 0;
				pictBox.Refresh();
				statBar.Text = "計算開始";
				// CalcArea runs a point-in-polygon test for every pixel of the bounding box, edges
				// included; for example, a 100 by 100 box takes 101 × 101 = 10,201 tests, which
				// this thread keeps off the UI.
				Thread t = new Thread( new ThreadStart (CurrentArea.CalcArea));
				t.Start();
			}
		}

		private void frmMain_Activated(object sender, System.EventArgs e)
		{
			// A disposed tool window is not recreated; only a hidden one is shown again.
			if ( AreaForm.IsDisposed )
				return;
			if ( !AreaForm.Visible){
				AreaForm.Show();
				this.Activate();
			}
		}

		private void mnuFileNew_Click(object sender, System.EventArgs e)
		{
			InitDraw();
		}

		private void InitDraw(){
			// The list is cleared before Refresh, so Paint returns early, and resetting
			// MouseStatus drops any shape in progress.
			theAreas.Clear();
			pictBox.Refresh();
			MouseStatus = 0;
			AreaForm.ListClear();
		}

		// 図形データファイルで使う型だけを復元する
		private class AreaFileBinder : SerializationBinder
		{
			/// <summary>
			/// assemblyName is ignored and only the full type name is matched. object[] is needed
			/// because it is the array an ArrayList keeps its items in.
			/// </summary>
			public override Type BindToType(string assemblyName, string typeName)
			{
				if ( typeName == typeof(ArrayList).FullName )
					return typeof(ArrayList);
				if ( typeName == typeof(Point).FullName )
					return typeof(Point);
				if ( typeName == typeof(object[]).FullName )
					return typeof(object[]);
				// The throw stops Deserialize, and mnuFileOpen_Click catches it and reports it.
				throw new SerializationException("許可されていない型です: " + typeName);
			}
		}

		private void mnuFileOpen_Click(object sender, System.EventArgs e)
		{
			openFileDlg.Filter = FileFilter;
			openFileDlg.DefaultExt = DefaultExtension;
			DialogResult result = openFileDlg.ShowDialog(this);
			if ( result == DialogResult.OK ){
				// The drawing is cleared before reading, so a failed load leaves an empty drawing.
				InitDraw();
                ArrayList aList = new ArrayList();
				CurFileName = openFileDlg.FileName;
				FileStream strm = File.Open(CurFileName, FileMode.Open );
				BinaryFormatter bf = new BinaryFormatter();
				bf.Binder = new AreaFileBinder();
				try {
					// The file must hold an ArrayList of ArrayLists of Points, which is the shape
					// mnuFileSaveAs_Click writes.
					aList = (ArrayList)bf.Deserialize(strm);
				}
				catch (Exception ex) {
					// A damaged or foreign file is reported, and its stream closed.
					strm.Close();
					MessageBox.Show("ファイルを読み込めません: " + ex.Message);
					return;
				}
				strm.Close();
				strm = null;
				AreaForm.ListClear();
				this.Text = "AreaCS - "+CurFileName;
				IEnumerator itor = aList.GetEnumerator();
				int i = 0;
				while(itor.MoveNext()){
					// Each stored point list is rebuilt into a new, subscribed Area through
					// AddPoint, and its area is recalculated.
					CurrentArea = new Area();
					CurrentArea.CalcComplete += new EventHandler(CurrentArea_CalcComplete);
					ArrayList bList = (ArrayList)itor.Current;
					IEnumerator pointItor = bList.GetEnumerator();
					Point p;
					while(pointItor.MoveNext()){
						p = (Point)pointItor.Current;
						CurrentArea.AddPoint(p.X,p.Y );
					}
					theAreas.Add(CurrentArea);
					statBar.Text = "計算開始";
					Thread t = new Thread( new ThreadStart (CurrentArea.CalcArea));
					// Threads are named CalcArea:0, CalcArea:1 and so on, in file order.
					t.Name = "CalcArea:"+(i++).ToString();
					t.Start();
				}
				pictBox.Refresh();
				// Blocks the UI for 100 ms per shape, for example 300 ms for three shapes, so
				// short calculations are already done when the list is shown; longer ones appear
				// once their CalcComplete fires.
				System.Threading.Thread.Sleep(100*theAreas.Count);
				AreaForm.DispAreas();
				}
		}

		private void mnuFileSaveAs_Click(object sender, System.EventArgs e)
		{
			saveFileDlg.Filter = FileFilter;
			saveFileDlg.DefaultExt = DefaultExtension;
			DialogResult result = saveFileDlg.ShowDialog(this);
			if ( result == DialogResult.OK ){
				IEnumerator itor = theAreas.GetEnumerator();
				ArrayList aList = new ArrayList();
				Area area;
				while ( itor.MoveNext()){
					area = (Area)itor.Current;
					// Only each shape's point list is saved, not the Area objects or their areas.
					aList.Add(area.XYs);
				}
				CurFileName = saveFileDlg.FileName;
				// File.Create overwrites an existing file of the same name.
				FileStream strm = File.Create(CurFileName);
				BinaryFormatter bf = new BinaryFormatter();
				bf.Serialize(strm, aList);
                strm.Close();
				strm = null;
				this.Text = "AreaCS - "+CurFileName;
			}
		}
	}
}
