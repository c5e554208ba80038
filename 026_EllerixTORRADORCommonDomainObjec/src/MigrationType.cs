// Source and target Exchange versions of a migration; every spelling the callers use of one version is an alias of the same value.
using System;
using System.Text.RegularExpressions;

namespace Ellerix.TORRADORCommon.DomainObjects
{
    /// <summary>
    /// Records the source and target Exchange versions of a migration and whether it stays inside
    /// one organisation, and tells whether the target is Exchange 2010 or a later on-premises
    /// release. Many enum names share one number, so callers may use any of a version's spellings
    /// and get the same value.
    /// </summary>
    [Serializable]
    public class MigrationType
    {
        /// <summary>
        /// The numbers do not follow release order: Exchange55 is 4, after Exchange2007 at 3, and
        /// Exchange2013 at 15 comes after non-version entries such as NT4 at 10, so no range
        /// comparison gives a version order. Because aliases are the same value, ToString on a
        /// shared value returns one of its names, not necessarily the one the caller assigned.
        /// </summary>
        public enum ExchangeVersion
        {
            none = NotSet, NA = NotSet, UnknownLegacy = NotSet, NotSet = 0, EllerixUnknown = NotSet,
            E2000 = Exchange2000, V2000 = Exchange2000, Exchange_2000 = Exchange2000, Exchange2000 = 1, Microsoft_Exchange_2000 = Exchange2000, Exchange2000_2003 = Exchange2000,
            Ex2003 = Exchange2003, Exchange2003 = 2, E2003 = Exchange2003, Microsoft_Exchange_2003 = Exchange2003, Exchange2003OrLater = Exchange2003,
            Ex2007 = Exchange2007, Exchange2007 = 3, Exch2007 = Exchange2007, E2007 = Exchange2007, V2007 = Exchange2007, Microsoft_Exchange_2007 = Exchange2007,
            _4 = Exchange55, Ex55 = Exchange55, E55 = Exchange55, V55 = Exchange55, Exchange55 = 4, Exchange5_5 = Exchange55, Exchange_5_5 = Exchange55, Exchange5X = Exchange55, Exchange5AndLegacy = Exchange55,
            Ex2010 = Exchange2010, Exch2010 = Exchange2010, E2010 = Exchange2010, Microsoft_Exchange_2010 = Exchange2010, Exchange2010OrAbove = Exchange2010, Exchange2010 = 5,
            O365 = Office365, Exchange365 = Office365, ExchangeO365 = Office365, Microsoft365 = Office365, Office365Version = Office365, ExchangeOnline = Office365, Online = Office365, VersionOnline = Office365, Office365 = 6, OfficeS_Exchange_Online = Office365, Exchange2010Online = Office365,
            Exchange2010SP2 = 7, Exchange2010SP2orhigher = Exchange2010SP2,
            Exchange2010SP3 = 8,
            ActiveDirectory = 9,
            NT4 = 10,
            ExchangeMAPI = 11,
            ExchangeInfopath = 12,
            ManualPSTOnly = 13,
            Contact2Contact = 14,
            Ex2013 = Exchange2013, Exch2013 = Exchange2013, Exchange2013 = 15, E2013 = Exchange2013, Microsoft_Exchange_2013 = Exchange2013,
            From2003To2010_Classic_Match = 16,
            Ex2016 = Exchange2016, Exchange2016 = 17, Exch2016 = Exchange2016, Exchange_2016 = Exchange2016, Microsoft_Exchange_2016 = Exchange2016,
            Ex2019 = Exchange2019, Exchange2019 = 18, Exch2019 = Exchange2019, Microsoft_Exchange_2019 = Exchange2019,
            ExchangeSE = 19, Ex2013SE = ExchangeSE
        }

        public ExchangeVersion SourceExchangeVersion, TargetExchangeVersion;
        public bool IntraOrgMigration;

        /// <summary>
        /// Compares against each qualifying value by name rather than by &gt;= because of that
        /// numbering. For example, Office365 (6), also reached as ExchangeOnline or
        /// Exchange2010Online, gives false, as does From2003To2010_Classic_Match (16).
        /// Exchange2010OrAbove and Exchange2010SP2orhigher give true because they are aliases of 5
        /// and 7.
        /// </summary>
        public bool IsExchange2010OrHigherTarget(bool intraOrgMailboxGuidsFlipped = false) => TargetExchangeVersion == ExchangeVersion.Exchange2010 || TargetExchangeVersion == ExchangeVersion.Exchange2010SP2 || TargetExchangeVersion == ExchangeVersion.Exchange2010SP3
            || TargetExchangeVersion == ExchangeVersion.Exchange2013 || TargetExchangeVersion == ExchangeVersion.Exchange2016 || TargetExchangeVersion == ExchangeVersion.Exchange2019 || TargetExchangeVersion == ExchangeVersion.ExchangeSE;
    }
}
