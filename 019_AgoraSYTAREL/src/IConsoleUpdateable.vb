' Implementers fill a given ListView with information or with an audit report.
Option Explicit On
Option Strict On
Public Interface IConsoleUpdateable

    Sub UpdateInformation(ByRef lv As System.Windows.Forms.ListView)
    Sub UpdateAuditReport(ByRef lv As System.Windows.Forms.ListView)

End Interface
