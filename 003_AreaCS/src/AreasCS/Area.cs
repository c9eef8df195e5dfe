using System;
using System.Collections;
using System.Drawing;
using System.Runtime.Serialization;


//////////////////
// **AreasCSパッケージ**
//平面図形の面積を求めます。
/////////////////

namespace AreasCS{
	public class CalculatedEventArgs :EventArgs{
		private int calculatedArea;	
		
		public CalculatedEventArgs(int calculatedArea ){
			this.calculatedArea = calculatedArea;
		}

		public int PolyArea {
			// PolyAreaプロパティの定義
			// calculatedAreaを読み出すだけ

			get{
				return calculatedArea;
			}
		}
	}

	//多角形の面積を求めます。
	[Serializable]
	public class Area
	{
		private ArrayList XYList;   //座標点を記録する
		private int theArea;		  //面積を記録する
		[NonSerialized]
		private EventHandler onCalcComplete;

		// CalcCompleteイベントは、
		// 面積の計算が完了したことを知らせます。
		public event EventHandler CalcComplete;

		// コンストラクタ
		public Area(){
			XYList = new ArrayList();
			theArea = 0;
			onCalcComplete = new EventHandler(OnCalcComplete);
		}

		// onCalcComplete is not serialized, so a deserialized Area needs it made again.
		[OnDeserialized]
		private void OnDeserialized(StreamingContext context){
			onCalcComplete = new EventHandler(OnCalcComplete);
		}

		public Area(int x, int y ) : this() {
			AddPoint(x, y);
		} 

		public ArrayList XYs {
			get{
				return XYList;
			}
			
		}

		public bool IsDone(){
			return done;
		}

		// 多角形のコーナーに関する情報を受け取るメソッド
		// 現在の多角形の頂点数を返します。
		public int AddPoint(int x, int y){
			XYList.Add (new Point(x,y));
			return XYList.Count;
		}

		public int GetPoints(){
			return XYList.Count;
		}

		// CalcCompleteイベントを発生させるメソッド。
		private void OnCalcComplete(Object sender, EventArgs e) {
			if (CalcComplete != null)
				CalcComplete(sender,e);
		}

		/// <summary>
		/// Copies the boxed Point values out of XYList in insertion order, which is the vertex
		/// order DrawPolygon needs.
		/// </summary>
		private Point[] ToArray(){
			Point[] points = new Point[XYList.Count];
			IEnumerator itor = XYList.GetEnumerator();
			int i=0;
			while(itor.MoveNext()){
				points[i++] = (Point)itor.Current;
			}
			return points;
		}

		public void Draw(Graphics g, Pen pen){
			// Fewer than two vertices gives nothing to outline, so such a shape is skipped instead
			// of drawn.
			if ( XYList.Count < 2)
				return;
			g.DrawPolygon(pen, ToArray());
		}

		// 面積を渡します。
		public int GetArea(){
			return theArea;
		}
		private bool done = false;
  

		// 面積を計算します。
		public void CalcArea(){
			// x2 and y2 start at 0, not int.MinValue, so the scanned box always reaches the
			// origin; points there lie outside and add no count, but negative coordinates would
			// leave x2 below x1 and the area at 0.
			int x1, x2,y1,y2;
			x1 = y1 = int.MaxValue;
			x2 = y2 = 0;
			IEnumerator itor = XYList.GetEnumerator();
			Point item;
			while(itor.MoveNext()){
				item = (Point)itor.Current;
				if ( item.X > x2 )
					x2 = item.X;
				if ( item.X < x1 )
					x1 = item.X;
				if ( item.Y > y2 )
					y2 = item.Y;
				if ( item.Y < y1 )
					y1 = item.Y;
			}
			// The area is a count of integer grid points that IsInside accepts, so a 10x10 square
			// from (0,0) to (10,10) gives 81: the 9x9 points strictly inside, since edge points
			// are rejected.
			theArea = 0;
			for ( int i=x1;i<=x2;i++)
				for (int j=y1; j<=y2; j++ )
					if ( IsInside(i,j) ) theArea++;
			// done is set before the event fires so a handler that calls IsDone already sees true;
			// this runs on the worker thread that calls CalcArea.
			done = true;
			// CalculatedEventArgsのインスタンスを作成。
			CalculatedEventArgs cargs= new CalculatedEventArgs(theArea);

			// OnCalcCompleteイベントを発生。
			onCalcComplete.Invoke(this, cargs);
		}

		// スワップするだけ
		private void swap(ref int v1, ref int v2)
		{ 
			int tmp = v2; 
			v2 = v1; 
			v1 = tmp; 
		} 
		
		// ( xc, yc ) がこの多角形の内部の点なら真
		private bool IsInside(int xc, int yc){ 
			Point[] pnt;
			int count = 0, pc; 
			int x1, x2, y1, y2; 
			int xpos; 
			pc = XYList.Count;
			pnt = new Point[pc ];
			IEnumerator itor = XYList.GetEnumerator();
			int i=0;
			while(itor.MoveNext()){
				pnt[i++] = (Point)(itor.Current);
            }
			for(i = 0; i < pc; i++){ 
				x1 = pnt[i].X; 
				if (i == pc-1)
					x2 = pnt[0].X; 
				else
					x2 = pnt[i + 1].X;

				y1 = pnt[i].Y; 
				if (i == pc-1)
					y2 = pnt[0].Y; 
				else
					y2 = pnt[i + 1].Y; 

				// Horizontal edges never cross a horizontal ray and would divide by zero below; a
				// point lying on one is on the boundary and counts as outside.
				if (y2 == y1){
					if (yc == y1 && Math.Min(x1, x2) <= xc && xc <= Math.Max(x1, x2))
						return false;
					continue; 
				}
               
				if (y1 > y2){ 
					swap(ref x1, ref x2); 
					swap(ref y1, ref y2); 
				} 

				// A crossing at the edge's lower end (larger y) is skipped, so a vertex the outline
				// passes through counts once, and a top or bottom vertex twice or not at all.
				if (yc == y2){
					continue; 
				}

				if (yc<y1 || y2 < yc) {
					continue; 
				}

				// Orders the end points by x so the xc < x1 test drops only edges wholly to the
				// right of the point.
				if (x1 > x2) { 
					swap(ref x1, ref x2); 
					swap(ref y1, ref y2); 
				} 
				
				if (xc < x1){
					continue; 
				}
              
				// Integer division truncates toward zero, so xpos is the crossing x rounded; with
				// (0,0)-(10,4) and yc=2, xpos is 5.
				xpos = (x2 - x1) * (yc - y1) / 
						(y2 - y1) + x1; 

				// A point exactly on an edge counts as outside, which keeps the area a count of
				// interior points only.
				if (xpos == xc) 
					return false; //｛この行は外部の座標です｝ 
				if (xpos < xc)
					count++;
			} 

			// An odd number of crossings to the left of the point means it is inside.
			if ((count % 2) == 0){ 
				return false; //’｛この行は外部の座標です｝ 
			} 
			else { 
				return true; //’｛この行は内部の座標です｝ 
			} 
		} 
	} 
} 
