using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using System.Collections;

namespace DALIMaps
{
    class SortButtons
    {
		/// <summary>
		/// Selection sort on Top, so the cost grows with the square of the button count. Strict
		/// less-than keeps the earlier entry when two buttons share a top, so ties stay in input
		/// order. An empty list gives an empty result.
		/// </summary>
		public ArrayList OrderByTop(ArrayList Main)
		{
			// The shallow clone lets the removals below leave the caller's list untouched, while
			// the buttons themselves are shared.
			ArrayList Ordered = new ArrayList();
			//clone the main list
			ArrayList Copy = (ArrayList)Main.Clone(); 
			//define variables
			Button cpltn;
			Button lfb = null;
			int lfbi = 0, d = 0, lftop = -1;
			//if the copy array list is not empty
			while (Copy.Count > 0)
			{
				lfbi = 0;
				lftop = 32767;
				d = 0;
				//having set counter to zero
				//for the size of the copy list
				for (d = 0; d < Copy.Count; d++)
				{
					//get a button 
					cpltn = (Button)Copy[d];
					//if that button top less then current value
					if (cpltn.Top < lftop)
					{
						//set data
						lfb = cpltn;
						lftop = cpltn.Top;
						lfbi = d;
					}
				}
				//put that button in the ordered array list
				Ordered.Add(lfb);
				//remove it from the copy list
				Copy.RemoveAt(lfbi);
			}
			//return the ordered list
			return Ordered;
		}
		/// <summary>
		/// The span runs from the first ordered top to the last ordered bottom, but never drops
		/// below all heights plus one pixel per button. For example, height 20 at tops 0, 30 and
		/// 100 gives a span of 120 against a floor of 63. An empty list throws on the index.
		/// </summary>
		public int CalcTopToBottom(ArrayList Copy)
		{
			//the total height of the distance from top to bottom of the buttons
			//maximum distance apart
			int MaxDist = 0, Bottom, Top;
			//the height of all the buttons added together
			int AllHeight = 0;
			//get the top of the first element
			Button cpltn = (Button)Copy[0];
			// Copy must already be ordered by top, or the span is measured between the wrong
			// buttons.
			Top = cpltn.Top;
			//get the bottom of the last element
			cpltn = (Button)Copy[Copy.Count - 1];
			Bottom = cpltn.Bottom;
			//calc the distance between the two
			MaxDist = Bottom - Top;
			//for each element in the list
			foreach (Button cp in Copy)
			{
				//add its height
				AllHeight += cp.Height;
				//and one extra (for the gap at least of one pixel)
				AllHeight++;
			}
			//if the total heights added together
			//are more than the max distance from top to bottom set that
			if (AllHeight > MaxDist)
				MaxDist = AllHeight;
			//return the result
			return MaxDist;
		}
		public int CalcTopToBottomHeight(ArrayList Copy)
		{
			//set the total top-bottom height to zero
			int AllHeight = 0;
			//  foreach element in the list
			foreach (Button cp in Copy)
			{
				//add its height
				AllHeight += cp.Height;
			}
			//return the result
			return AllHeight;
		}
		/// <summary>
		/// given an array list of buttons for buttons to join
		/// Arrange these buttons from top to bottom in the order they appeat
		/// set the top left of the first element at the same location as it was already
		/// space out the remaining elements from the bottom of that first element to the top of the last element
		/// such that they are evenly spaced apart between the bottom of the last element and the top of the one above it
		/// </summary>
		/// <param name="arrayMain"></param>
		public void EqualGapsTopBottom(ArrayList arrayMain)
		{
			//order the buttons to form to make from top to bottom
			ArrayList Copy = OrderByTop(arrayMain);
			Button temp;
			//the largest extent of this group of buttons as it runs from top to bottom 
			int MaxDist = CalcTopToBottom(Copy);
			//the height of all the buttons added together
			int AllHeight = CalcTopToBottomHeight(Copy);
			//differnce between the  distance from top to bottom 
			//of all the buttons added together and
			//the distance if they were evenly arranged
			float xp = MaxDist - AllHeight;
			//divide this by the total number of buttons
			float Spacing = xp = xp / (arrayMain.Count - 1);
			Point p;
			//now position the first item in the order
			temp = (Button)Copy[0];
			//leave it where it is
			p = new Point(temp.Location.X, temp.Location.Y);
			// The cast truncates, so a fractional spacing such as 1.5 becomes 1. The last button
			// can then end short of its original bottom.
			int Yp = temp.Bottom + (int)Spacing;
			for (int d = 1; d < Copy.Count; d++)
			{
				//get the next element
				temp = (Button)Copy[d];
				//just move the y axis amount (keep the x the same)
				p = new Point(temp.Location.X, Yp);
				//set the location
				temp.Location = p;
				//calc the new yp value
				Yp = temp.Bottom + (int)Spacing;
			}
		}

		/// <summary>
		/// Button t moves down t pixels, so the gaps widen while the first button stays fixed.
		/// </summary>
		public void IncreaseGapsTopBottom(ArrayList arrayMain)
		{
			//order the buttons to form to make from top to bottom
			ArrayList Copy = OrderByTop(arrayMain);
			//for each button after the first
			for (int t = 1; t < Copy.Count; t++)
			{
				Button temp = (Button)Copy[t];
				//increase Y position by its index, so each gap grows by one pixel
				Point p = new Point(temp.Location.X, temp.Location.Y + t);
				//set the location
				temp.Location = p;
			}
		}

		public void DecreaseGapsTopBottom(ArrayList arrayMain)
		{
			//order the buttons to form to make from top to bottom
			ArrayList Copy = OrderByTop(arrayMain);
			//get the first element
			Button temp = (Button)Copy[0];
			Point p;
			//get its current bottom
			int yy = temp.Bottom;

			//for the remainder of the list 
			int Y;
			// Every later button rises by the same pixel, so only the gap under the first button
			// narrows. No button goes above the first button's bottom.
			for (int t = 1; t < Copy.Count; t++)
			{
				//get an element from the list
				temp = (Button)Copy[t];
				//find its y position
				Y = temp.Location.Y - 1;
				//if the value attemtping to be set
				//would be higher than the Due top position
				//just set it to the due top position
				if(Y < yy ) Y= yy;
				//minus one pixel
				p = new Point(temp.Location.X, Y);
				//set the location
				temp.Location = p;
			}
		}

		public void RemoveGapsTopBottom(ArrayList arrayMain)
		{
			//order the buttons to form to make from top to bottom
			ArrayList Copy = OrderByTop(arrayMain);
			//get the first element
			Button temp = (Button)Copy[0];
			Point p;
			//get the position just below its bottom
			int yy = temp.Bottom + 1;
			//for the rest of the elements
			for (int t = 1; t < Copy.Count; t++)
			{
				//get the element
				temp = (Button)Copy[t];
				//find its y position
				p = new Point(temp.Location.X, yy);
				//set the location
				temp.Location = p;
				//find the next yy position
				yy += temp.Height ;
			}
		}

		//order the buttons from left to right
		public ArrayList OrderByLeft(ArrayList Main)
		{
			ArrayList Ordered = new ArrayList();
			// The shallow clone lets the removals below leave the caller's list untouched. Ties on
			// Left stay in input order.
			ArrayList Copy = (ArrayList)Main.Clone(); // clone the selection list
			Button cpltn;
			Button lfb  = null;
			int lfbi= 0,d = 0, lftop = -1;
			while (Copy.Count > 0)
			{
				lfbi = 0;
				lftop = 32767;
				for (d = 0; d < Copy.Count; d++)
				{
					cpltn = (Button)Copy[d];
					if (cpltn.Left < lftop)
					{
						lfb = cpltn;
						lftop = cpltn.Left;
						lfbi = d;
					}
				}
				Ordered.Add(lfb);
				Copy.RemoveAt(lfbi);
			}
			return Ordered;
		}
		public int CalcLeftToRight(ArrayList Copy)
		{
			//the total width of the distance from left to right of the buttons
			//maximum distance apart
			int MaxDist = 0, Right, Left;
			//the width of all the buttons added together
			int AllWidth = 0;
			//get the left of the first element
			Button cpltn = (Button)Copy[0];
			// Copy must already be ordered by left. Otherwise the span, with its floor of all
			// widths plus one pixel per button, is measured between the wrong buttons.
			Left = cpltn.Left;
			//get the right of the last element
			cpltn = (Button)Copy[Copy.Count - 1];
			Right = cpltn.Right;
			//calc the distance between the two
			MaxDist = Right - Left;
			//for each element in the list
			foreach (Button cp in Copy)
			{
				//add its width
				AllWidth += cp.Width;
				//and one extra (for the gap at least of one pixel)
				AllWidth++;
			}
			//if the total widths added together
			//are more than the max distance from left to right set that
			if (AllWidth > MaxDist)
				MaxDist = AllWidth;
			//return the result
			return MaxDist;
		}
		public int CalcLeftToRightWidth(ArrayList Copy)
		{
			//set the total left-right width to zero
			int AllWidth = 0;
			//foreach element in the list
			foreach (Button cp in Copy)
			{
				//add its width
				AllWidth += cp.Width;
			}
			//return the result
			return AllWidth;
		}
		/// <summary>
		/// given an array list of buttons for buttons to join
		/// Arrange these buttons from left to right in the order they appeat
		/// set the top left of the first element at the same location as it was already
		/// space out the remaining elements from the right of that first element to the left of the last element
		/// such that they are evenly spaced apart between the right of each element and the left of the next one
		/// </summary>
		/// <param name="arrayMain"></param>
		public void EqualGapsLeftRight(ArrayList arrayMain)
		{
			//order the buttons to form to make from left to right
			ArrayList Copy = OrderByLeft(arrayMain);
			Button temp;
			//the largest extent of this group of buttons as it runs from left to right 
			int MaxDist = CalcLeftToRight(Copy);
			//the width of all the buttons added together
			int AllWidth = CalcLeftToRightWidth(Copy);
			//differnce between the  distance from left to right 
			//of all the buttons added together and
			//the distance if they were evenly arranged
			float xp = MaxDist - AllWidth;
			//divide this by the total number of buttons
			float Spacing = xp = xp / (arrayMain.Count - 1);
			Point p;
			//now position the first item in the order
			temp = (Button)Copy[0];
			//leave it where it is
			p = new Point(temp.Location.X, temp.Location.Y);
			// The cast truncates the spacing, so the last button can end short of its original
			// right edge.
			int Xp = temp.Right + (int)Spacing;
			for (int d = 1; d < Copy.Count; d++)
			{
				//get the next element
				temp = (Button)Copy[d];
				//just move the x axis amount (keep the y the same)
				p = new Point(Xp, temp.Location.Y);
				//set the location
				temp.Location = p;
				//calc the new xp value
				Xp = temp.Right + (int)Spacing;
			}
		}

		public void IncreaseGapsLeftRight(ArrayList arrayMain)
		{
			//order the buttons to form to make from left to right
			ArrayList Copy = OrderByLeft(arrayMain);
			//for each button after the first
			for (int t = 1; t < Copy.Count; t++)
			{
				Button temp = (Button)Copy[t];
				//increase X position by its index, so each gap grows by one pixel
				Point p = new Point(temp.Location.X + t, temp.Location.Y);
				//set the location
				temp.Location = p;
			}
		}

		public void DecreaseGapsLeftRight(ArrayList arrayMain)
		{
			//order the buttons to form to make from left to right
			ArrayList Copy = OrderByLeft(arrayMain);
			//get the first element
			Button temp = (Button)Copy[0];
			Point p;
			//get its current right
			int yy = temp.Right;

			//for the remainder of the list 
			int X;
			// Every later button shifts left by the same pixel, so only the gap after the first
			// button narrows. No button goes left of the first button's right.
			for (int t = 1; t < Copy.Count; t++)
			{
				//get an element from the list
				temp = (Button)Copy[t];
				//find its x position
				X = temp.Location.X - 1;
				//if the value attemtping to be set
				//would be further left than the due left position
				//just set it to the due left position
				if(X < yy ) X = yy;
				//minus one pixel
				p = new Point(X, temp.Location.Y);
				//set the location
				temp.Location = p;
			}
		}

		public void RemoveGapsLeftRight(ArrayList arrayMain)
		{
			//order the buttons to form to make from left to right
			ArrayList Copy = OrderByLeft(arrayMain);
			//get the first element
			Button temp = (Button)Copy[0];
			Point p;
			//get the position just right of it
			int yy = temp.Right + 1;
			//for the rest of the elements
			for (int t = 1; t < Copy.Count; t++)
			{
				//get the element
				temp = (Button)Copy[t];
				//find its x position
				p = new Point( yy,temp.Location.Y );
				//set the location
				temp.Location = p;
				//find the next yy position
				yy += temp.Width;
			}
		}
    }
}
