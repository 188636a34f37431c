/*
 * An exception type with no message or data beyond System.Exception.
 */
using System;

namespace Agora.Athena.Datasources
{
    public class AthenaDisplayReferenceException : System.Exception
    {
        public AthenaDisplayReferenceException() : base()
        {
        }
    }
}
