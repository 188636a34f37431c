/*
 * Signals that an ICE file could not be written to local storage; ICEFilePersister wraps whatever
 * exception the write raised in it, passing that cause on to the base.
 */
using System;
using LansaRio.Common.Util.Error;

namespace Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile
{
    public class ICEFilePersistenceException : SSException
    {
        private const String EXCEPTION_ID = "2002-3";

        private static readonly String __SSRES__USER = "Can not store the ice file to locale : '{0}'.";

        private static readonly String __SSRES__DETAIL = "Can not store the ice file to locale : '{0}'.";


        public ICEFilePersistenceException(Exception inner)
            : base(inner, null)
        {
        }
    }
}
