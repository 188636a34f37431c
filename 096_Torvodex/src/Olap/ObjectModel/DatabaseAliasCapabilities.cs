/*
 * Answers which OLAP features a database alias supports, deciding each flag from the parent
 * alias's type and, for some flags, from its driver, its XMLA use or its descriptor's IsAS2000
 * flag. Nothing is cached: every property reads the parent on each call, so the answers follow any
 * change to the alias. Several flags are defined through others. HasExceptionRanges,
 * HasPresentation and HasRanking change together with HasSubtotals, and
 * CanFilterByRegularExpression follows CanFilterByWildcard.
 */
namespace Torvodex.Olap.ObjectModel
{
    using Torvodex.Reporting.DatabaseInterfaces;

    internal class DatabaseAliasCapabilities : IDatabaseAliasCapabilities
    {
        /// <summary>
        /// The alias whose type and connection details every capability reads.
        /// </summary>
        private DatabaseAlias parent;

        public DatabaseAliasCapabilities(DatabaseAlias _parent)
        {
            this.parent = _parent;
        }

        public bool HasCalculations
        {
            // Any alias that the parent reports as OLAP supports calculations, whatever its type.
            get { return this.parent.IsOlap; }
        }

        public bool HasSubtotals
        {
            // Only AS aliases have subtotals; exception ranges, presentation and ranking reuse
            // this answer.
            get { return this.parent.Type == DatabaseAliasType.AS; }
        }

        public bool HasExceptionRanges
        {
            get { return this.HasSubtotals; }
        }

        public bool HasPresentation
        {
            get { return this.HasSubtotals; }
        }

        public bool HasRanking
        {
            get { return this.HasSubtotals; }
        }

        public bool HasKPIs
        {
            get 
            {
                // Alea aliases support KPIs unless their driver is RA. AS, Sap, TM1 and MPC always
                // support them, and any other type does not.
                switch (this.parent.Type)
                {
                    case DatabaseAliasType.Alea:
                        if (this.parent.Driver == ProviderDriver.RA)
                        {
                            return false;
                        }
                        else
                        {
                            return true;
                        }

                    case DatabaseAliasType.AS:
                    case DatabaseAliasType.Sap:
                    case DatabaseAliasType.TM1:
                    case DatabaseAliasType.MPC:
                        return true;

                    default:
                        return false;
                }
            }
        }

        public bool CanInvertHierarchy
        {
            // Sap aliases lack hierarchy inversion, as well as the unique-name sorting and
            // filtering, property sorting and descendant-leaf flag below; every other type has
            // them.
            get { return (this.parent.Type != DatabaseAliasType.Sap); }
        }

        public bool CanSortByUniqueName
        {
            get { return (this.parent.Type != DatabaseAliasType.Sap); }
        }

        public bool CanSortByProperty
        {
            get { return (this.parent.Type != DatabaseAliasType.Sap); }
        }

        public bool HasDescendantsFlagLeaves
        {
            get { return (this.parent.Type != DatabaseAliasType.Sap); }
        }

        public bool CanFilterByUniqueName
        {
            get { return (this.parent.Type != DatabaseAliasType.Sap); }
        }

        public bool CanFilterByProperty
        {
            get
            {
                // Property and caption filters are offered for every alias type.
                return true;
            }
        }

        public bool CanFilterByCaption
        {
            get
            {
                return true;
            }
        }

        public bool CanFilterByWildcard
        {
            get
            {
                // Sap, TM1 and MPC have no wildcard filtering. AS has it except when the
                // descriptor is IsAS2000 and the alias uses XMLA, and Alea and any unlisted type
                // have it.
                switch (this.parent.Type)
                {
                    case DatabaseAliasType.Sap:
                        return false;

                    case DatabaseAliasType.TM1:
                        return false;

                    case DatabaseAliasType.MPC:
                        return false;

                    case DatabaseAliasType.AS:
                        return !(this.parent.Descriptor.IsAS2000 && this.parent.IsXmla);

                    default:
                        return true;
                }
            }
        }

        public bool CanFilterByRegularExpression
        {
            get
            {
                return this.CanFilterByWildcard;
            }
        }

        public bool CanFilterByDate
        {
            get
            {
                // Date filtering, like date sorting below, is limited to AS aliases.
                return this.parent.Type == DatabaseAliasType.AS;
            }
        }

        public bool HasFilterTypeNumber
        {
            get
            {
                // Number filtering, and through HasSortingDataTypeNumber number sorting as well,
                // is unavailable only for Sap.
                return (this.parent.Type != DatabaseAliasType.Sap);
            }
        }

        public bool HasSortingDataTypeNumber
        {
            get
            {
                return this.HasFilterTypeNumber;
            }
        }

        public bool HasSortingDataTypeDate
        {
            get
            {
                return (this.parent.Type == DatabaseAliasType.AS);
            }
        }

        public bool HasPropertyKEY
        {
            get
            {
                // KEY is available for AS, and for MPC only over XMLA; every other type, including
                // unlisted ones, lacks it.
                switch (this.parent.Type)
                {
                    case DatabaseAliasType.AS:
                        return true;

                    case DatabaseAliasType.Alea:
                        return false;

                    case DatabaseAliasType.Sap:
                        return false;

                    case DatabaseAliasType.TM1:
                        return false;

                    case DatabaseAliasType.MPC:
                        return this.parent.IsXmla;

                    default:
                        return false;
                }
            }
        }

        public bool HasPropertyNAME
        {
            get
            {
                // NAME, and through HasPropertyID also ID, is missing only for Sap, TM1 and MPC.
                return this.parent.Type != DatabaseAliasType.Sap &&
                    this.parent.Type != DatabaseAliasType.TM1 &&
                    this.parent.Type != DatabaseAliasType.MPC;
            }
        }

        public bool HasPropertyID
        {
            get
            {
                return this.HasPropertyNAME;
            }
        }

        public bool BreakHierarchyAlwaysOn
        {
            get
            {
                // Breaking the hierarchy cannot be turned off for MPC aliases that do not use
                // XMLA.
                return parent.Type == DatabaseAliasType.MPC && !parent.IsXmla;
            }
        }

        public bool CanSupressEmptyElements
        {
            // Suppressing empty elements is offered for every type except Sap.
            get { return (this.parent.Type != DatabaseAliasType.Sap); }
        }
    }
}
