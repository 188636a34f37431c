// The import callback contract that ReportImportPasteHandler implements: asked for each object an
// import finds already in the repository.
using System;

/// <summary>What the import does with an object that already exists.</summary>
public enum ImportAction
{
    Overwrite,
    Skip,
    Cancel
}

/// <summary>The object being imported.</summary>
public class ImportedObjectInformation
{
    public ImportedObjectInformation(Guid id, string name, string type)
    {
        ID = id;
        Name = name;
        Type = type;
    }

    public Guid ID { get; private set; }
    public string Name { get; private set; }
    public string Type { get; private set; }
}

/// <summary>Answers the import's question for each conflicting object.</summary>
public interface IImportCallback
{
    ImportAction ImportingObject(ImportedObjectInformation data);
}
