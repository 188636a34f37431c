Imports System.ComponentModel.Design
Imports System.Xml
Imports Microsoft.Office.Core
Imports NUnit.Framework
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' The add-in is loaded once, as Excel loads it, and its ribbon callbacks are called by the names that
''' its ribbon XML gives, as Office calls them.
''' </summary>
<TestFixture()> _
Public Class RibbonTests

    ''' <summary>
    ''' Receives the ribbon UI that the onLoad callback is given; it counts Invalidate calls so a
    ''' test can see whether the add-in reached the ribbon it was loaded with.
    ''' </summary>
    Private Class RibbonUI
        Implements IRibbonUI
        ''' <summary>
        ''' Starts at 0 and only grows. The refresh test compares it with its own earlier reading,
        ''' so invalidations from other tests do not upset it.
        ''' </summary>
        Public Invalidated As Integer
        Public Sub Invalidate() Implements IRibbonUI.Invalidate
            Invalidated += 1
        End Sub
    End Class

    ''' <summary>
    ''' Carries the id and tag that each callback reads. Both come from the XML element's
    ''' attributes, and an absent attribute gives "".
    ''' </summary>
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

    ''' <summary>
    ''' Set once in LoadAddIn and shared by every test, so macros registered in one test stay in xl
    ''' for the tests that follow.
    ''' </summary>
    Private xl As Excel.ApplicationClass
    Private ribbon As IRibbonExtensibility
    Private loadedUI As RibbonUI
    Private doc As XmlDocument
    Private ns As XmlNamespaceManager
    ''' <summary>
    ''' Filled by the macros registered in the button test and cleared before each press, so after a
    ''' press it holds only that press's calls.
    ''' </summary>
    Private ReadOnly macroCalls As New List(Of String)

    ''' <summary>
    ''' Follows Excel's order. Initialize sets Application, which CreateRibbonExtensibilityObject
    ''' copies into the ribbon, so RequestService must come after it. The onLoad callback is then
    ''' called by the name on the XML's root element.
    ''' </summary>
    <OneTimeSetUp()> _
    Public Sub LoadAddIn()
        xl = New Excel.ApplicationClass()
        Dim host As New ServiceContainer()
        host.AddService(GetType(Excel.Application), xl)
        Dim addIn As New ExcelAddIn.ThisAddIn(host)
        addIn.Initialize()
        ribbon = CType(addIn.RequestService(GetType(IRibbonExtensibility).GUID), IRibbonExtensibility)
        addIn.OnStartup()

        doc = New XmlDocument()
        doc.LoadXml(ribbon.GetCustomUI("Microsoft.Excel.Workbook"))
        ns = New XmlNamespaceManager(doc.NameTable)
        ' Binds the prefix c to the root's namespace, so the XPath in Controls matches whichever
        ' customUI namespace the XML uses.
        ns.AddNamespace("c", doc.DocumentElement.NamespaceURI)
        loadedUI = New RibbonUI()
        CallByName(ribbon, doc.DocumentElement.GetAttribute("onLoad"), CallType.Method, loadedUI)
    End Sub

    Private Function Controls(ByVal xpath As String) As List(Of XmlElement)
        Dim list As New List(Of XmlElement)
        For Each e As XmlElement In doc.SelectNodes(xpath, ns)
            list.Add(e)
        Next
        Return list
    End Function

    ''' <summary>
    ''' Calls the ribbon method named by the given attribute, such as onAction, with a control built
    ''' from the element's id and tag, as Office does, and returns that callback's result.
    ''' </summary>
    Private Function Callback(ByVal control As XmlElement, ByVal attribute As String) As Object
        Return CallByName(ribbon, control.GetAttribute(attribute), CallType.Method, New RibbonControl(control.GetAttribute("id"), control.GetAttribute("tag")))
    End Function

    <Test()> _
    Public Sub EachButtonRunsItsTagMacroWithItsScope()
        ' Maps each button id to the one macro call its press must make, written as
        ' name(arguments).
        Dim expected As New Dictionary(Of String, String) From {
            {"Summary", "'LsAgXLB.xla'!AgXLB_Report(Summary)"},
            {"Transactions", "'LsAgXLB.xla'!AgXLB_Report(Transactions)"},
            {"Cube", "'LsAgXLB.xla'!AgXLB_Report(Cube)"},
            {"Workbook", "'LsAgXLB.xla'!AgXLB_Recalculate(Workbook)"},
            {"Worksheet", "'LsAgXLB.xla'!AgXLB_Recalculate(Worksheet)"},
            {"Range", "'LsAgXLB.xla'!AgXLB_Recalculate(Range)"},
            {"Logon", "LsAgXLB.Logon()"},
            {"Logoff", "LsAgXLB.Logoff()"}}
        Dim buttons As List(Of XmlElement) = Controls("//c:button")
        Dim pressed As New List(Of String)
        For Each button As XmlElement In buttons
            Dim macro As String = button.GetAttribute("tag")
            ' Each tag gets a macro that records its name and arguments. For example, Summary's
            ' tag with the argument Summary records "'LsAgXLB.xla'!AgXLB_Report(Summary)".
            xl.Macros(macro) = Function(args As Object())
                                   macroCalls.Add(macro & "(" & String.Join(",", args) & ")")
                                   Return Nothing
                               End Function
        Next
        For Each button As XmlElement In buttons
            macroCalls.Clear()
            Callback(button, "onAction")
            ' Each press must make exactly one call, equal to the expected entry; the id is the
            ' failure message.
            Assert.That(macroCalls, [Is].EqualTo({expected(button.GetAttribute("id"))}), button.GetAttribute("id"))
            pressed.Add(button.GetAttribute("id"))
        Next
        ' EquivalentTo ignores order, so the XML's buttons must be exactly the eight expected ids.
        Assert.That(pressed, [Is].EquivalentTo(expected.Keys))
    End Sub

    <Test()> _
    Public Sub LabelsAndStatesComeFromTheXlaByControlId()
        ' Each getter answers from the control id in args(0), so the ribbon must pass it on by id;
        ' Cube comes back disabled and Range hidden.
        xl.Macros("'LsAgXLB.xla'!AgXLB_GetShowLabelXL") = Function(args As Object()) "Label " & CStr(args(0))
        xl.Macros("'LsAgXLB.xla'!AgXLB_GetControlEnabled") = Function(args As Object()) CStr(args(0)) <> "Cube"
        xl.Macros("'LsAgXLB.xla'!AgXLB_GetControlVisible") = Function(args As Object()) CStr(args(0)) <> "Range"
        ' Answers True only for a call with no arguments, so the menu check passes only if
        ' getEnabled reaches this macro without a control id.
        xl.Macros("'LsAgXLB.xla'!AgXLB_GetVisionMenuEnabled") = Function(args As Object()) args.Length = 0
        For Each button As XmlElement In Controls("//c:button")
            Dim id As String = button.GetAttribute("id")
            Assert.That(Callback(button, "getLabel"), [Is].EqualTo("Label " & id))
            Assert.That(Callback(button, "getEnabled"), [Is].EqualTo(id <> "Cube"), id)
            Assert.That(Callback(button, "getVisible"), [Is].EqualTo(id <> "Range"), id)
        Next
        Dim menu As XmlElement = Controls("//c:menu")(0)
        Assert.That(Callback(menu, "getEnabled"), [Is].True)
    End Sub

    <Test()> _
    Public Sub EachImageOfTheXmlLoads()
        ' Is.Not.Empty keeps the loop from passing with nothing to check; each image name must
        ' come back from loadImage as a Bitmap.
        Dim images As List(Of XmlElement) = Controls("//*[@image]")
        Assert.That(images, [Is].Not.Empty)
        For Each control As XmlElement In images
            Dim image As Object = CallByName(ribbon, doc.DocumentElement.GetAttribute("loadImage"), CallType.Method, control.GetAttribute("image"))
            Assert.That(image, [Is].InstanceOf(Of System.Drawing.Bitmap)(), control.GetAttribute("image"))
        Next
    End Sub

    <Test()> _
    Public Sub RibbonRefleshInvalidatesTheLoadedRibbonOnly()
        ' Reads the count first, since earlier callbacks may already have invalidated.
        Dim before As Integer = loadedUI.Invalidated
        CType(ribbon, ExcelAddIn.DorverenQAAddin).RibbonReflesh()
        Assert.That(loadedUI.Invalidated, [Is].EqualTo(before + 1))
        ' A ribbon whose onLoad was never called has no UI to invalidate, and RibbonReflesh
        ' throws.
        Assert.Throws(Of NullReferenceException)(Sub() Call New ExcelAddIn.DorverenQAAddin().RibbonReflesh())
    End Sub

    <Test()> _
    Public Sub ASecondAddInCannotReplaceTheFirst()
        ' Gives a fresh host its own Application; initializing a second ThisAddIn after
        ' LoadAddIn's must throw NotSupportedException.
        Dim host As New ServiceContainer()
        host.AddService(GetType(Excel.Application), New Excel.ApplicationClass())
        Assert.Throws(Of NotSupportedException)(Sub() Call New ExcelAddIn.ThisAddIn(host).Initialize())
    End Sub

End Class
