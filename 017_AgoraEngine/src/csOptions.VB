Option Explicit On

<System.Runtime.InteropServices.ProgId("RenverexOptions_NET.csOptions")> Public Class csOptions
End Class
