using System;
using Torvodex.Reporting.Common;

namespace Torvodex.Reporting.Panes
{
	/// <summary>What a pane object asks its pane to do.</summary>
	public enum PaneCommand
	{
		NodePreview,
		NodeProperties,
		Design,
		Properties,
		Preview
	}

	public class PaneCommandEventArgs : EventArgs
	{
		public PaneCommandEventArgs(PaneCommand command, object data)
		{
			Command = command;
			Data = data;
		}

		public PaneCommand Command { get; private set; }
		public object Data { get; private set; }
		/// <summary>The object the command is for (the command's data).</summary>
		public object CurrentObject { get { return Data; } }
	}

	/// <summary>A docking pane of the main window: a tree of pane objects in a list view.</summary>
	public abstract class Pane : System.Windows.Forms.UserControl
	{
		private readonly IApplicationContext context;

		protected Pane(IApplicationContext context)
		{
			this.context = context;
		}

		public IApplicationContext ApplicationContext
		{
			get { return this.context; }
		}

		/// <summary>Commands the pane's objects pass on to the application.</summary>
		public event EventHandler<PaneCommandEventArgs> Command;

		public virtual void OnCommand(object sender, PaneCommandEventArgs e)
		{
			if (this.Command != null)
				this.Command(sender, e);
		}

		public new virtual void Dispose()
		{
			base.Dispose();
		}

		/// <summary>Clears the pane's selection.</summary>
		public virtual void Deselect()
		{
		}
	}

	/// <summary>A pane whose document and view the derived pane creates; T names its commands.</summary>
	public abstract class Pane<T> : Pane
	{
		protected PaneDocument<T> document;
		protected PaneView<T> view;

		protected Pane(IApplicationContext context)
			: base(context)
		{
			this.document = this.CreateDocument();
			this.view = this.CreateView();
		}

		protected abstract PaneDocument<T> CreateDocument();

		protected abstract PaneView<T> CreateView();

		public PaneView<T> View
		{
			get { return this.view; }
		}

		/// <summary>The object type of the selected node (0: none).</summary>
		protected int GetSelectedNodeType()
		{
			PaneObjectBase selected = this.document.SelectedObject;
			return selected == null ? 0 : selected.ObjectType;
		}

		/// <summary>The object behind the selected node when it is a TData, else null.</summary>
		protected TData GetSelectedNodeData<TData>() where TData : class
		{
			PaneObjectBase selected = this.document.SelectedObject;
			return selected == null ? null : selected.Object as TData;
		}

		public override void Deselect()
		{
			foreach (Torvodex.ListControls.ITreeNode node in this.document.GetSelection())
				node.Selected = false;
		}

		public override void Dispose()
		{
			this.view.Dispose();
			this.document.Dispose();
			base.Dispose();
		}
	}
}
