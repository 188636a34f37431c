/*
 * Gives access to per-cube and per-dimension cache and refresh settings for a database alias, and
 * announces changes to them. The settings collections are returned only when the alias exists and
 * its provider is ODBO, and are null otherwise. Retrieve looks up stored settings and falls back
 * to in-memory defaults, with dimension defaults taken from the cube's settings; Ensure adds a
 * stored entry seeded from what Retrieve returns. For the native Alea alias, dimension lookups,
 * additions and change notices use an empty cube name. Synchronize raises SettingsChanged with a
 * path naming the cube or dimension, and does nothing outside a valid context.
 */
using System;
using Dorveren.Reporting.DataProvider;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.DatabaseInterfaces;
using Torvodex.Reporting.OlapObjectManagement;

namespace Torvodex.Reporting.OlapObjectModel
{
    public class OlapSettings
    {
        /// <summary>
        /// Raised with the owning alias as sender, not this object.
        /// </summary>
        public event EventHandler<OlapSettingsChangedEventArgs> SettingsChanged;

        private readonly DatabaseAlias _parent;

        internal OlapSettings(DatabaseAlias parent)
        {
            _parent = parent;
        }

        #region Public API

        public ICubeSettingsCollection CubeSettings
        {
            // Read through the parent's TheOnlyAlias on each access; null when ValidContext is
            // false.
            get { return ValidContext ? _parent.TheOnlyAlias.ProjectCubeAttributes : null; }
        }

        public IDimensionSettingsCollection DimensionSettings
        {
            get { return ValidContext ? _parent.TheOnlyAlias.ProjectDimensionAttributes : null; }
        }

        #endregion

        #region Internal methods

        private bool ValidContext
        {
            get { return _parent != null && _parent.Provider.IsODBO; }
        }

        private void FireSettingChanged(OlapSettingsChangedEventArgs args)
        {
            // Copied to a local so that a handler removed between the null test and the call
            // cannot leave a null delegate to invoke.
            EventHandler<OlapSettingsChangedEventArgs> handler = SettingsChanged;
            if (handler != null)
            {
                handler(_parent, args);
            }
        }

        public IPureCubeSettings Retrieve(string cube)
        {
            IPureCubeSettings result = CubeSettings.Find(cube);
            if (result != null)
            {
                return result;
            }

            // Defaults when no stored cube entry exists: user dimension cache mode, "Auto"
            // refresh, no attribute or value cache, accessible; DefaultView keeps its initial
            // value.
            return new VirtualCubeSettings
                {
                    DimensionCacheMode = CacheMode.User,
                    RefreshMode = "Auto",
                    UseAttributeCache = false,
                    UseValueCache = false,
                    Accessible = true
                };
        }

        public IPureDimensionSettings Retrieve(string cube, string dimension)
        {
            // Dimension settings of the native Alea alias are keyed without a cube, so a lookup
            // for cube "Sales" becomes a lookup under the empty cube name.
            if (IsNativeAlea())
            {
                cube = string.Empty;
            }

            IPureDimensionSettings result = DimensionSettings.Find(cube, dimension);
            if (result != null)
            {
                return result;
            }

            // The fallback inherits cache mode, refresh mode and attribute caching from the cube's
            // settings, which in turn may be the defaults above.
            IPureCubeSettings settings = Retrieve(cube);

            return new VirtualDimensionSettings
                {
                    DimensionCacheMode = settings.DimensionCacheMode,
                    RefreshMode = settings.RefreshMode,
                    UseAttributeCache = settings.UseAttributeCache,
                    Accessible = true
                };
        }

        public ICubeSettings Ensure(string cube)
        {
            ICubeSettings virtualSettings = this.CubeSettings.Find(cube);
            if (virtualSettings == null)
            {
                // Read before Add so the seed values come from the existing store or the defaults,
                // not from the newly added entry.
                IPureCubeSettings dbSettings = Retrieve(cube);
                virtualSettings = this.CubeSettings.Add(cube);
                Copy(dbSettings, virtualSettings);
            }

            return virtualSettings;
        }

        public IDimensionSettings Ensure(string cube, string dimension)
        {
            if (IsNativeAlea())
            {
                cube = string.Empty;
            }

            IDimensionSettings virtualSettings = DimensionSettings.Find(cube, dimension);
            if (virtualSettings == null)
            {
                // Retrieve repeats the empty-cube substitution, so the Alea key stays the same for
                // lookup and addition.
                IPureDimensionSettings dbSettings = Retrieve(cube, dimension);
                virtualSettings = DimensionSettings.Add(cube, dimension);
                Copy(dbSettings, virtualSettings);
            }

            return virtualSettings;
        }

        /// <summary>
        /// Only announces a change for a whole cube; no settings are read or written.
        /// </summary>
        public void Synchronize(string cube)
        {
            OlapSettingsPath path = new OlapSettingsPath
                                        {
                                            PathType = OlapSettingsPath.Type.Cube,
                                            Cube = cube
                                        };

            Synchronize(path);
        }

        public void Synchronize(string cube, string dimension)
        {
            if (IsNativeAlea())
            {
                cube = string.Empty;
            }

            OlapSettingsPath path = new OlapSettingsPath
                                        {
                                            PathType = OlapSettingsPath.Type.Dimension,
                                            Cube = cube,
                                            Dimension = dimension
                                        };

            Synchronize(path);
        }

        private bool IsNativeAlea()
        {
            // Both the provider type and the driver must be Alea for the empty-cube keying to
            // apply.
            return _parent.Provider.Type == DatabaseAliasType.Alea &&
                   _parent.Driver == ProviderDriver.Alea;
        }

        private static void Copy(IPureCubeSettings from, IPureCubeSettings to)
        {
            to.DefaultView = from.DefaultView;
            to.UseValueCache = from.UseValueCache;
            to.UseAttributeCache = from.UseAttributeCache;
            to.DimensionCacheMode = from.DimensionCacheMode;
            to.RefreshMode = from.RefreshMode;
        }

        /// <summary>
        /// Besides the cache and refresh values, the primary and secondary attribute cube and field
        /// are copied; the cube overload copies DefaultView and value caching instead.
        /// </summary>
        private static void Copy(IPureDimensionSettings from, IPureDimensionSettings to)
        {
            to.Accessible = from.Accessible;
            to.UseAttributeCache = from.UseAttributeCache;
            to.DimensionCacheMode = from.DimensionCacheMode;
            to.RefreshMode = from.RefreshMode;

            to.PrimaryAttributeCube = from.PrimaryAttributeCube;
            to.PrimaryAttributeField = from.PrimaryAttributeField;
            to.SecondaryAttributeCube = from.SecondaryAttributeCube;
            to.SecondaryAttributeField = from.SecondaryAttributeField;
        }

        private void Synchronize(OlapSettingsPath path)
        {
            // Outside a valid context no event is raised.
            if (!ValidContext)
            {
                return;
            }

            OlapSettingsChangedEventArgs args = new OlapSettingsChangedEventArgs
                                                    {
                                                        Path = path
                                                    };

            FireSettingChanged(args);
        }

        #endregion
    }
}
