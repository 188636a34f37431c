namespace Dorveren.Reporting.DataProvider.Bridge
{
    /// <summary>
    /// One connection to the data provider, made by BridgeLoader.CreateServiceBridge for the loaded provider version.
    /// Objects are returned as ESObjectData; null reports a failure, whose messages went to the callback.
    /// </summary>
    public interface IDataServiceBridge
    {
        bool Connect(ConnectionParameters parameters);
        void Close();

        // The groups on the path and then the object itself; for a null group path, the root group.
        ESObjectDataCollection GetESObject(string path, long id, ESObjectData.Type type);
        ESObjectDataCollection GetESChildObjects(ESObjectData parent, ESObjectData.Type type);
        // Fresh data of the object, or null when it was deleted.
        ESObjectData RefreshESObject(ESObjectData data);

        // For a null unique name the hierarchy's root node; else the nodes from the top down to the named node.
        ESObjectDataCollection GetHierarchyNode(ESDimensionData dimension, ESObjectData hierarchy, string uniqueName);
        ESObjectDataCollection GetHierarchyNodes(ESDimensionData dimension, ESObjectData hierarchy, ESObjectData parentNode);
        ESObjectDataCollection GetESParameterLookupValues(ESObjectData service, ESParameterData parameter, ESExecutionOption options);

        ESResultPage ExecuteES(ESObjectData service, ESExecutionOption options);
        ESResultPage ExecuteESPaged(ESObjectData service, ESExecutionOption options, int pageSize);
        ESResultPage GetExecutedESPage(int executedServiceHandle, int page);
        void CloseExecutedES(int executedServiceHandle);
    }
}
