using System;

namespace Agora.Athena.Datasources
{
    /// <summary>
    /// AthenaBinaryStorageObject is an interface that must be implemented on objects stored in an <see cref="AthenaWorkbook"/> 
    /// </summary>
    public interface AthenaBinaryStorageObject
    {

        /// <summary>
        /// Returns the unique identifier for the object.
        /// </summary>
        string Key
        {
            // The key identifies the object, so two stored objects should not share one.
            get;
        }

        /// <summary>
        /// Returns the object as a Byte Array
        /// </summary>
        /// <returns></returns>
        byte[] ToBytes();

        /// <summary>
        /// Set's the state of the object from the BYte Array that is passed in.
        /// </summary>
        /// <param name="data">Byte array representing state of the object</param>
        void FromBytes(byte[] data);
    }
}
