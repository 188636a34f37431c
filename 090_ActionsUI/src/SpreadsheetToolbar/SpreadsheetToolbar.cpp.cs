/*
 * Base for toolbar hosts that own one ToolbarForm. Subclasses fill it and tear it down through
 * onCreateForm and onClosedForm, while this class disposes the form and scores candidate positions
 * for it against every screen's working area.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Torvodex.onVision.SpreadsheetDialogs.Sparklines;

namespace SpreadsheetToolbar
{
	/************************ ToolbarHelper implementation ************************/
	internal abstract unsafe partial class ToolbarHelper : IDisposable
	{
		private IToolbarCallbacks* _callbacks;
		private ToolbarForm _dlg;

		public abstract void onCreateForm();
		public abstract void onClosedForm();

		public ToolbarHelper(IToolbarCallbacks* callbacks)
		{
			_callbacks = callbacks;
			_dlg = null;
		}

		/// <summary>
		/// Closes, then disposes the form and clears the field; a second call does nothing because
		/// _dlg is already null.
		/// </summary>
		private void DeleteDialog()
		{
			if (_dlg != null)
			{
				_dlg.Close();
				IDisposable disposable = _dlg;
				if (disposable != null)
				{
					disposable.Dispose();
				}
				_dlg = null;
			}
		}

		/// <summary>
		/// Requires the form to exist, since a null _dlg throws NullReferenceException.
		/// </summary>
		public void Disconnect()
		{
			_dlg.Closed -= new EventHandler(onClosed);
		}

		public void Connect()
		{
			_dlg.Closed += new EventHandler(onClosed);
		}

		public ToolbarForm getForm()
		{
			return _dlg;
		}

		public bool IsOnScreen(Rectangle rect)
		{
			//Check if it intersects with any screen
			for(int i = 0; i < Screen.AllScreens.Length; i++)
			{
				Rectangle workingArea = Screen.AllScreens[i].WorkingArea;
				if(workingArea.IntersectsWith(rect))
				{
					return true;
				}
			}
			return false;
		}

		public bool IsCompletelyOnScreen(Rectangle rect)
		{
			//Check if it is contained in any screen
			for(int i = 0; i < Screen.AllScreens.Length; i++)
			{
				Rectangle workingArea = Screen.AllScreens[i].WorkingArea;
				if(workingArea.Contains(rect))
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// A candidate counts only if it lies wholly inside one screen, and among those the one
		/// whose center is nearest to the form's current center wins, measured by Manhattan
		/// distance. Example: form at (100,100) sized 200x50, candidate (400,100): centers are
		/// (200,125) and (500,125), so the difference is 300. With oldres -1, oldres becomes 300
		/// and bestpoint becomes (400,100).
		/// </summary>
		public void EvaluateResult(Point newstart, Rectangle avoid, ref int oldres, Point* bestpoint)
		{
			//Get all the values we need
			Size size = _dlg.Size;
			Point avoidLocation = _dlg.Location;

			Rectangle avoidrect = new Rectangle(avoidLocation, size);
			Rectangle inspectrect = new Rectangle(newstart, _dlg.Size);

			//Check if rectangle is indeed on the screen
			if(IsCompletelyOnScreen(inspectrect)){

				//Now evaluate the difference between the two centers
				Size inspectsize = inspectrect.Size;
				Size avoidsize = avoidrect.Size;
				Point inspectpos = new Point(inspectrect.Left + inspectsize.Width / 2, inspectrect.Top + inspectsize.Height / 2);
				Point avoidpos = new Point(avoidrect.Left + avoidsize.Width / 2, avoidrect.Top + avoidsize.Height / 2);

				//Calculate the Manhatten distance 
				int difference = Math.Abs(avoidpos.X - inspectpos.X) + Math.Abs(avoidpos.Y - inspectpos.Y);

				//Check if this is the best answer yet
				if(oldres == -1 || oldres > difference){
					oldres = difference;
					(*bestpoint) = newstart;
				}
			}
		}

		protected virtual void Dispose(bool disposing)
		{
			if (disposing)
			{
				DeleteDialog();
			}
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
	}
}
