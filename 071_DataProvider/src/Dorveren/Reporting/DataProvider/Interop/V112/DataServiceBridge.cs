using System;

namespace Dorveren.Reporting.DataProvider.Interop.V112
{
    using OutputDataType = Bridge.ESObjectData.DataType;

    /// <summary>
    /// Bridge for provider version 1.1.2, used by BridgeLoader for V112.
    /// </summary>
    public class DataServiceBridge : Bridge.IDataServiceBridge
    {
        unsafe pmdp112.DataService* pDataService;
        Bridge.IMessageCallback pCallback;

        public DataServiceBridge(Bridge.IMessageCallback pMessageCallback)
        {
            // A null callback is rejected here, so the stored callback is never null afterwards.
            if (pMessageCallback == null)
            {
                throw new InvalidOperationException("DataServiceBridge: No callback specified.");
            }
            pCallback = pMessageCallback;

            
        }

    }
}
