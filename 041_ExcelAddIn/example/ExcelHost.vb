Imports System.ComponentModel.Design
Imports System.Xml
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' Plays Excel's part for the ExcelAddIn add-in, as Excel can't be had here: creates the add-in as Excel
''' would, raises its start-up, loads its ribbon XML and presses each ribbon button. The macros of the
''' LsAgXLB.xla add-in that the buttons run are not in the tree: here each one prints what it was given.
''' </summary>
Module ExcelHost

    Private Class RibbonUI
        Implements IRibbonUI
        Public Sub Invalidate() Implements IRibbonUI.Invalidate
            Console.WriteLine("ribbon invalidated")
        End Sub
    End Class

    Private Class RibbonControl
        Implements IRibbonControl
        Private ReadOnly _id, _tag As String
        Public Sub New(ByVal id As String, ByVal tag As String)
            _id = id : _tag = tag
        End Sub
        Public ReadOnly Property Id() As String Implements IRibbonControl.Id
            Get
                Return _id
            End Get
        End Property
        Public ReadOnly Property Tag() As String Implements IRibbonControl.Tag
            Get
                Return _tag
            End Get
        End Property
    End Class

    Sub Main()
        Dim xl As New Excel.ApplicationClass()
        Dim host As New ServiceContainer()
        host.AddService(GetType(Excel.Application), xl)

        ' Excel loads the add-in, asks it for its ribbon and raises its start-up.
        Dim addIn As New ExcelAddIn.ThisAddIn(host)
        addIn.Initialize()
        Dim ribbon As IRibbonExtensibility = CType(addIn.RequestService(GetType(IRibbonExtensibility).GUID), IRibbonExtensibility)
        addIn.OnStartup()

        Dim doc As New XmlDocument()
        doc.LoadXml(ribbon.GetCustomUI("Microsoft.Excel.Workbook"))
        Dim ns As New XmlNamespaceManager(doc.NameTable)
        ns.AddNamespace("c", doc.DocumentElement.NamespaceURI)
        Dim buttons As XmlNodeList = doc.SelectNodes("//c:button", ns)

        For Each button As XmlElement In buttons
            Dim macro As String = button.GetAttribute("tag")
            xl.Macros(macro) = Function(args As Object())
                                   Console.WriteLine("  macro {0}({1})", macro, String.Join(", ", args))
                                   Return Nothing
                               End Function
        Next

        CallByName(ribbon, doc.DocumentElement.GetAttribute("onLoad"), CallType.Method, New RibbonUI())
        For Each button As XmlElement In buttons
            Console.WriteLine("press {0}", button.GetAttribute("id"))
            CallByName(ribbon, button.GetAttribute("onAction"), CallType.Method, New RibbonControl(button.GetAttribute("id"), button.GetAttribute("tag")))
        Next
    End Sub

End Module
