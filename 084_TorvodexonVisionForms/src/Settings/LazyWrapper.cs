using System;
using Torvodex.Reporting.Forms.Settings;

namespace Torvodex.onVision.Forms.Settings
{
  /// <summary>
  /// Helper class to wrap <see cref="Lazy{T}"/>-class.
  /// Needed because there are no covariants for generics.
  /// It ensures that a SettingsControl loaded via GetType.Assembly can be added and used.
  /// </summary>
  public class LazyWrapper
  {
    /// <summary>
    /// The constructor is private, so instances can only be built through Create.
    /// </summary>
    LazyWrapper() { }

    /// <summary>
    /// Create LazyWrapper for type [TX].
    /// </summary>
    /// <typeparam name="TX">Type of of SettingsControl</typeparam>
    /// <returns></returns>
    public static LazyWrapper Create<TX>() where TX : SettingsControl, new()
    {
      // TX is only constructed when Lazy.Value is first read. LazyType is available before that
      // happens.
      var lazyWrapper = new LazyWrapper
      {
        Lazy = new Lazy<SettingsControl>(() => { return new TX(); }),
        LazyType = typeof(TX)
      };
      return lazyWrapper;
    }

    /// <summary>
    /// TheLazy itself.
    /// </summary>
    public Lazy<SettingsControl> Lazy
    {
      get;
      set;
    }

    /// <summary>
    /// The type wrapped in the Lazy. Needed to obtain the assembly.
    /// </summary>
    public Type LazyType
    {
      get;
      set;
    }
  }
}
