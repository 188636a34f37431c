/*
 * Holds the per-index settings of an SQS link, an optional user-defined object, and converts them
 * to and from a byte array. The bytes are a leading boolean flag, followed by the UDO's own saved
 * data when the flag is true. Key joins the SLK_ prefix with the index, so index 0 gives "SLK_0".
 */
using System;
using Agora.Athena.Datasources;
using System.IO;

namespace Agora.Athena.Functions.SQS
{
    internal class AthenaFunctionSQSLinkSettings : AthenaBinaryStorageObject
    {
        const string StorageKey = "SLK_";

        private AthenaFormulaSQSUDO _udo;
        private int _Index;

        public AthenaFunctionSQSLinkSettings(int index)
        {
            _Index = index;
        }

        public int Index
        {
            get { return _Index; }
        }

        public bool IsUDO
        {
            get
            { return (_udo != null); }
        }

        public AthenaFormulaSQSUDO UDO
        {
            get { return _udo; }
            set { _udo = value; }
        }

        /// <summary>Saves the settings to a binary blob.</summary>
        public byte[] ToBytes()
        {
            MemoryStream m = new MemoryStream();
            BinaryWriter w = new BinaryWriter(m);
            if (IsUDO)
            {
                w.Write(true);
                _udo.Save(w);
            }
            else w.Write(false);
            // Closing the writer flushes it before ToArray copies the buffer; ToArray still works
            // on the closed MemoryStream.
            w.Close();
            return m.ToArray();
        }

        public void FromBytes(byte[] data)
        {
            BinaryReader r = new BinaryReader(new MemoryStream(data));
            // A false flag clears any UDO already held, so loading replaces earlier settings
            // instead of merging with them.
            if (r.ReadBoolean())
            {
                _udo = new AthenaFormulaSQSUDO();
                _udo.Load(r);
            }
            else _udo = null;
        }

        public string Key
        {
            get { return StorageKey + Index; }
        }

    }
}
