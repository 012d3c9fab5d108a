using Autodesk.AutoCAD.Geometry;

using System;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad {
	public static class Arranges {
		/// <summary>
		/// index is 0-based and rows*cols must not be 0. Y grows downward. Example: rows=2, cols=3,
		/// index=7 gives block 1, row 0, column 1.
		/// </summary>
		public static Point3d CalculateLocation(this Point3d bspt, int index, int rows, int cols, double spacex, double spacey, double blocky) {

			//indexは0始まり
			//bspt pt

			var num = index % (rows*cols); //各blockでの行列上での配置を求めるための数字
			var blocknu = index / (rows*cols);//何個目のblok?

			var y = num / cols;//行数　0始まり
			var x = num % cols;//列数　0始まり

			return new Point3d(bspt.X + ( x * spacex ), bspt.Y - ( y * spacey ) - blocknu * blocky,0);
			}
		public static Point3d CalculateLocationXY(this Point3d bspt, int index, int rows, int cols, double spacex, double spacey, double blockx) {
			//ブロック同士をx方向に配置する
			//indexは0始まり
			//bspt pt

			var num = index % ( rows * cols ); //各blockでの行列上での配置を求めるための数字　
			var blocknu = index / ( rows * cols );//何個目のblok?

			var y = num / cols;//行数　0始まり
			var x = num % cols;//列数　0始まり

			return new Point3d(bspt.X + ( x * spacex ) + blocknu * blockx, bspt.Y - ( y * spacey ),0);
			}
		public static Point3d CalculateLocationX(this Point3d bspt, int index, int rows, int cols, double spacex, double spacey, double blockx) {
			//ブロック同士をx方向に配置する
			//indexは0始まり
			//bspt pt

			var num = index % ( rows * cols ); //各blockでの行列上での配置を求めるための数字　
			var blocknu = index / ( rows * cols );//何個目のblok?

			var y = num / cols;//行数　0始まり
			var x = num % cols;//列数　0始まり

			return new Point3d(bspt.X + ( x * spacex ) + blocknu * blockx, bspt.Y - ( y * spacey ),0);
			}
		public static Point3d CalculateLocation(this Point3d bspt, int index, int rows, int cols, double spacex, double spacey, Vector3d vblock) {

			//indexは0始まり
			//bspt pt

			var num = index % ( rows * cols ); //各blockでの行列上での配置を求めるための数字
			var blocknu = index / ( rows * cols );//何個目のblok?

			var y = num / cols;//行数　0始まり
			var x = num % cols;//列数　0始まり

			return new Point3d(bspt.X + ( x * spacex ), bspt.Y - ( y * spacey ),0) + blocknu * vblock;
			}
		
		/// <summary>
		/// Rows are rounded up and the unused trailing cells keep default(T). Example: 7 items with
		/// col=3 give a 3x3 array with the last two cells empty.
		/// </summary>
		public static T[,] FillArray<T>(this List<T> vs,int col) {
			//リストから2次元配列を作成する
			//col 列数　row行数は作成枚数/col
			var row =Math.Ceiling((double)vs.Count / col);
			
			EDs.Princ("FillArray: col/row="+ col + "/"+row, "");
			var newbuff = new T[(int)row, col];
			for(var i=0;i<vs.Count;i++) {
				var newr = Math.Floor((double)i / col);//0始まり
				var newc = i % col;//0始まり
				newbuff[(int)newr,newc]=vs[i];
				}
			return newbuff;
			}
		
		/// <summary>
		/// spacex[i] is the gap after column i, so column x sits at the sum of the first x gaps.
		/// Take tolerates arrays that are too short.
		/// </summary>
		public static Point3d CalculateLocation(this Point3d bspt, int index, int rows, int cols, double[] spacex, double[] spacey, double blocky) {

			//indexは0始まり
			//bspt pt

			var num = index % ( rows * cols ); //各blockでの行列上での配置を求めるための数字
			var blocknu = index / ( rows * cols );//何個目のblok?

			var y = num / cols;//行数　0始まり
			var x = num % cols;//列数　0始まり

			return new Point3d(bspt.X + spacex.Take(x).Sum(), bspt.Y-spacey.Take(y).Sum() - blocknu * blocky, 0);
			}

		}
	}
