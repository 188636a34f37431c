namespace Sparklines {
  using System;
  using Torvodex.onVision.SpreadsheetDialogs.Sparklines;

  internal unsafe partial class SparklineHelper {
    /// <summary>Hands the chosen sparkline type to the host.</summary>
    private void OnModelChanged(object sender, SparklineGroupEventArgs e)
    {
      _callbacks->OnSparklineTypeChanged((int)e.Type);
    }

    private void OnDeleteSparkline(object sender, EventArgs e)
    {
      _callbacks->OnDeleteSparkline();
    }

    /// <summary>Unhooks and disposes the toolbar made by onCreateForm; nothing happens without one.</summary>
    private void DeleteToolbar()
    {
      if (_toolbar == null)
        return;
      _toolbar.SparklineModelChanged -= _modelChanged;
      _toolbar.DeleteSparkline -= _sparklineDelete;
      if (_toolbar.Parent != null)
        _toolbar.Parent.Controls.Remove(_toolbar);
      _toolbar.Dispose();
      _toolbar = null;
    }
  }
}
