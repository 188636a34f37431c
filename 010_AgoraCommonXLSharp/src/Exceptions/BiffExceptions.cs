/*
 * Declares five exception types that each only pass a message to Exception and add no fields, so a
 * catch block can tell these failure kinds apart by type alone.
 */
using System;

namespace Agora.Common.XLSharp.Exceptions {
    public class CorruptFileFormatException : Exception {
        public CorruptFileFormatException( string message ) : base ( message ) { }
    }

    public class ExpectedGlobalsException : Exception{
        public ExpectedGlobalsException( string message ) : base ( message ) { }
    }

    public class InvalidBiffFileException : Exception{
        public InvalidBiffFileException( string message ) : base ( message ) { }
    }

    public class InvalidBiffStreamException : Exception{
        public InvalidBiffStreamException( string message ) : base ( message ) { }
    }

    public class UnknownBiffFormatException : Exception{
        public UnknownBiffFormatException( string message ) : base ( message ) { }
    }
}
