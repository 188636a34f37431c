namespace Agora.Common.XLSharp.Read.Records.Worksheet.Obj
{
    /// <summary>
    /// 
    /// This record is the Biff record that indicates the of an Obj complex record
    /// </summary>
    internal class ObjEndRecord : ObjBaseRecord
    {
        // Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ObjEndRecord"/> class.
        /// </summary>
        public ObjEndRecord() : base(XLObjRecordTypes.End,null,0,0)
        {
            
        }

        /// <summary>
        ///  returns the object as a string for debug purpose
        /// </summary>
        public override string ToString()
        {
            return "End Of Object Records";
        }
    }
}
