/*
 * Implements the bridge interface for V120, the version BridgeLoader maps to this class, over a
 * native pmdp.DataService object held through a pointer. Connect creates that object on first use
 * and connects it, and Close disconnects, deletes and forgets it. Each query in between runs
 * through Call, which reports a missing connection or any thrown exception to the message callback
 * and returns null instead. A MarshallerEx turns provider results into bridge types and execution
 * options into provider options. A paged run returns a handle that GetExecutedESPage and
 * CloseExecutedES take back.
 */
using System;
using System.Collections.Generic;

namespace Dorveren.Reporting.DataProvider.Interop
{
    using OutputDataType = Bridge.ESObjectData.DataType;

    public class DataServiceBridge : Bridge.IDataServiceBridge
    {
        /// <summary>
        /// Null until the first Connect and again after Close; Call treats null as not connected.
        /// </summary>
        unsafe pmdp.DataService* pDataService;
        Bridge.IMessageCallback pCallback;

        public DataServiceBridge(Bridge.IMessageCallback pMessageCallback)
        {
            // Rejecting null here lets every later EmitMessage call go without a check.
            if (pMessageCallback == null)
            {
                throw new InvalidOperationException("DataServiceBridge: No callback specified.");
            }
            pCallback = pMessageCallback;


        }


        // Marshals provider objects to bridge objects and back.
        MarshallerEx marshaller = new MarshallerEx();

        public bool Connect(Bridge.ConnectionParameters parameters)
        {
            unsafe
            {
                List<string> errors = new List<string>();
                try
                {
                    // Creates the native object only once; a retry after a failed connect reuses
                    // it.
                    if (pDataService == null)
                    {
                        pDataService = pmdp.DataService.New();
                    }
                    // CultureInfo.Name, for example "fr-FR"; with no language the provider gets
                    // null.
                    string locale = parameters.Language == null ? null : parameters.Language.Name;
                    // errors is handed to the provider for its reasons; a true result returns at
                    // once without any callback message.
                    if (pDataService->connect(parameters.Server, parameters.Port, parameters.Tenant, parameters.Username, parameters.Password, parameters.Ticket, locale, errors))
                    {
                        return true;
                    }
                }
                catch (Exception e)
                {
                    // A throw from New or connect becomes one more error message.
                    errors.Add(e.Message);
                }
                // Each collected reason goes out as a separate Error message; a false result with
                // no reasons emits nothing.
                foreach (string error in errors)
                {
                    pCallback.EmitMessage(Bridge.IMessageCallback.MessageLevel.Error, error);
                }
                return false;
            }
        }

        public void Close()
        {
            unsafe
            {
                if (pDataService != null)
                {
                    // Disconnects before freeing the native object. Clearing the pointer makes a
                    // second Close do nothing and makes later queries report Not connected.
                    pDataService->disconnect();
                    pmdp.DataService.Delete(pDataService);
                    pDataService = null;
                }
            }
        }

        // Runs a provider call; a failure goes to the callback and gives the default value (null).
        T Call<T>(Func<T> call)
        {
            unsafe
            {
                // Checked before the lambda runs, so no query dereferences a null pointer.
                if (pDataService == null)
                {
                    pCallback.EmitMessage(Bridge.IMessageCallback.MessageLevel.Error, "DataServiceBridge: Not connected.");
                    return default(T);
                }
            }
            try
            {
                // Exceptions from the provider and from marshaling both end in the catch. Callers
                // get null, which also results when the provider itself returns null.
                return call();
            }
            catch (Exception e)
            {
                pCallback.EmitMessage(Bridge.IMessageCallback.MessageLevel.Error, e.Message);
                return default(T);
            }
        }

        public Bridge.ESObjectDataCollection GetESObject(string path, long id, Bridge.ESObjectData.Type type)
        {
            unsafe
            {
                // The bridge type is cast by number to the provider's enum.
                return Call(() => marshaller.ToCollection(pDataService->getObject(path, (pmdp.ExportServiceObjectData_Type)type)));
            }
        }

        public Bridge.ESObjectDataCollection GetESChildObjects(Bridge.ESObjectData parent, Bridge.ESObjectData.Type type)
        {
            unsafe
            {
                return Call(() =>
                {
                    List<pmdp.ExportServiceObjectData> items = pDataService->getChildObjects(parent.id, (pmdp.ExportServiceObjectData_Type)type);
                    Bridge.ESObjectDataCollection result = marshaller.ToCollection(items);
                    // Index i in result matches item i because ToCollection maps items one to one
                    // and in order; the items != null test covers a null list.
                    for (int i = 0; items != null && i < items.Count; ++i)
                    {
                        // a parameter's lookup dimension
                        pmdp.ExportServiceParameterData p = items[i] as pmdp.ExportServiceParameterData;
                        // ToObject builds an ESParameterData for every provider parameter, so the
                        // cast holds. A throwing getDimension fails the whole call with null.
                        if (p != null && p.dimension != null)
                        {
                            ((Bridge.ESParameterData)result.GetItem(i)).dimension = (Bridge.ESDimensionData)marshaller.ToObject(pDataService->getDimension(p.dimension));
                        }
                    }
                    return result;
                });
            }
        }

        public Bridge.ESObjectData RefreshESObject(Bridge.ESObjectData data)
        {
            unsafe
            {
                // Fetches the object again by id and returns a new bridge object; the argument
                // itself is not modified.
                return Call(() => marshaller.ToObject(pDataService->refreshObject(data.id)));
            }
        }

        public Bridge.ESObjectDataCollection GetHierarchyNode(Bridge.ESDimensionData dimension, Bridge.ESObjectData hierarchy, string uniqueName)
        {
            unsafe
            {
                return Call(() => marshaller.ToCollection(pDataService->getHierarchyNode(hierarchy.id, uniqueName)));
            }
        }

        public Bridge.ESObjectDataCollection GetHierarchyNodes(Bridge.ESDimensionData dimension, Bridge.ESObjectData hierarchy, Bridge.ESObjectData parentNode)
        {
            unsafe
            {
                return Call(() => marshaller.ToCollection(pDataService->getHierarchyNodes(hierarchy.id, parentNode.id)));
            }
        }

        public Bridge.ESObjectDataCollection GetESParameterLookupValues(Bridge.ESObjectData service, Bridge.ESParameterData parameter, Bridge.ESExecutionOption options)
        {
            unsafe
            {
                return Call(() => marshaller.ToCollection(pDataService->getLookupValues(service.id, parameter.id)));
            }
        }

        public Bridge.ESResultPage ExecuteES(Bridge.ESObjectData service, Bridge.ESExecutionOption options)
        {
            unsafe
            {
                // Same as ExecuteESPaged except that 0 goes to the provider as the page size.
                return Call(() => marshaller.ToPage(pDataService->execute(service.id, marshaller.ToOption(options), 0)));
            }
        }

        public Bridge.ESResultPage ExecuteESPaged(Bridge.ESObjectData service, Bridge.ESExecutionOption options, int pageSize)
        {
            unsafe
            {
                return Call(() => marshaller.ToPage(pDataService->execute(service.id, marshaller.ToOption(options), pageSize)));
            }
        }

        public Bridge.ESResultPage GetExecutedESPage(int executedServiceHandle, int page)
        {
            unsafe
            {
                // executedServiceHandle comes from a page returned by an earlier execute or
                // getPage call.
                return Call(() => marshaller.ToPage(pDataService->getPage(executedServiceHandle, page)));
            }
        }

        public void CloseExecutedES(int executedServiceHandle)
        {
            unsafe
            {
                // The lambda returns true only so the void provider call fits Call; the result is
                // discarded.
                Call(() => { pDataService->closeExecution(executedServiceHandle); return true; });
            }
        }
    }
}
