Imports System.IO
Imports Agora.Engine

''' <summary>
''' The engine's product members and its product directory through the gateway in local mode,
''' against the engine started behind its licence gate (LocalSession) with a second product, PRODB,
''' installed in its product directory as a DataLink install leaves it.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class GatewayProductTests

    ''' <summary>
    ''' The session of the running test, stopped by the TearDown below.
    ''' </summary>
    Private S As LocalSession
    ''' <summary>
    ''' The temporary folder made by NewFolder, if a test made one; TearDown deletes it with its
    ''' contents.
    ''' </summary>
    Private Folder As String

    <TearDown>
    Public Sub SessionStop()
        If S IsNot Nothing Then S.Stop()
        S = Nothing
        If Folder IsNot Nothing AndAlso Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Folder = Nothing
    End Sub

    Private Function NewFolder() As String
        ' A GUID in the name gives each test its own folder under the system temp path.
        Folder = Path.Combine(Path.GetTempPath(), "agora_products_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    <Test>
    Public Sub TheCurrentProductShowsItsDefinitionsVersionAndBuildDate()
        S = LocalSession.LoggedOn("PRODB")
        Dim Product = S.Client.LocalClient.Alchemy.Product
        ' An unknown code fails with True and leaves no product set, as the next line checks.
        Assert.That(Product.Check("NOPE"), [Is].True)
        Assert.That(Product.IsSet, [Is].False)
        ' Find sets PRODB as the current product; the session's messages explain a failure.
        Assert.That(Product.Find("PRODB"), [Is].False, String.Join(" / ", S.Messages))
        Assert.That(Product.IsSet, [Is].True)
        Assert.That(Product.Version(), [Is].EqualTo("1"))
        ' The build date of its definition file (written just now), not the empty date.
        Assert.That(Product.CompileDateStamp(), [Is].EqualTo(Now).Within(TimeSpan.FromMinutes(10)))
        Assert.That(Product.ToolTip, [Is].EqualTo("PRODB"))
        Assert.That(Product.AccessDenied(), [Is].False)
        ' The base key drops the suffix after the colon and is given in upper case.
        Assert.That(Product.ProductBaseKeyGet("prodb:2"), [Is].EqualTo("PRODB"))
        ' The comparison passes over the trailing blank and the case, but PRODB:1 and PRODB:2
        ' count as different.
        Assert.That(Product.CompareProductCodesAreSame("prodb ", "PRODB"), [Is].True)
        Assert.That(Product.CompareProductCodesAreSame("PRODB:1", "PRODB:2"), [Is].False)
        Dim Window = Product.Window()
        ' The product window's lookup list holds both the installed PRODB and the sample Vision.
        Assert.That(DirectCast(Window.Details, csDtoLookupDynamicList).Item.Select(Function(i) i.FilterCode), Does.Contain("PRODB").And.Contain("Vision"))
    End Sub

    <Test>
    Public Sub SegmentsKeepTheirStartAndLengthInTheExtractMode()
        ' The segment calls need a started session only, no logon.
        S = LocalSession.Start()
        Dim Product = S.Client.LocalClient.Alchemy.Product
        Dim Mode As csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE = csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_SUM
        ' False means the segment was stored; the Get then returns start 3 and length 12 for the
        ' same mode.
        Assert.That(Product.LogicSegmentSet(Mode, 3S, 12S), [Is].False)
        Dim Offset, Length As Short
        Assert.That(Product.LogicSegmentGet(Mode, Offset, Length), [Is].False)
        Assert.That({Offset, Length}, [Is].EqualTo({3S, 12S}))
        ' A start out of range leaves the mode, and a mode that is no segment has none.
        Assert.That(Product.LogicSegmentSet(Mode, 0S, 5S), [Is].True)
        ' IS_SUM is assigned again before the Get, which now returns True.
        Mode = csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_SUM
        Assert.That(Product.LogicSegmentGet(Mode, Offset, Length), [Is].True)
    End Sub

    <Test>
    Public Sub OemTextConvertsToAnsiAndBack()
        S = LocalSession.Start()
        Dim Product = S.Client.LocalClient.Alchemy.Product
        Dim Info = Globalization.CultureInfo.CurrentCulture.TextInfo
        ' The test encodes the result with the current culture's ANSI code page and compares it
        ' with Café encoded in its OEM code page, so the converted text carries the OEM bytes.
        Dim Oem = Product.ConvertStrANSItoOEM("Café")
        Assert.That(Text.Encoding.GetEncoding(Info.ANSICodePage).GetBytes(Oem), [Is].EqualTo(Text.Encoding.GetEncoding(Info.OEMCodePage).GetBytes("Café")))
        ' Converting back gives the original text.
        Assert.That(Product.ConvertStrOEMtoANSI(Oem), [Is].EqualTo("Café"))
    End Sub

    <Test>
    Public Sub TheProductDirectoryListsDetailsAndComparesVersions()
        S = LocalSession.Start("PRODB")
        Dim Product = S.Client.Fenteno.Product
        ' The list of an empty path gives the installed products, here PRODB only, with version,
        ' description and platforms.
        Dim Installed = Product.DirectoryListGet({""})
        Assert.That(Installed.Item.Select(Function(i) i.Code & " " & i.Version & " " & i.Description & " " & i.Platforms), [Is].EqualTo({"PRODB 1 PRODB MYSQL"}))
        ' The update files below are dated against this build date of the installed PRODB.
        Dim Built = Installed.Item(0).BuildDate
        ' An update folder: the same product built earlier and built later, one not installed, one
        ' that needs a newer application.
        Dim Updates = NewFolder()
        ' PRODB built one day before the installed one is to be reported as an old version.
        ProductFileWrite(Path.Combine(Updates, "A"), "PRODB", "1", Built.AddDays(-1))
        ProductFileWrite(Path.Combine(Updates, "B"), "OTHER", "1", Built)
        ' The extra "99" argument marks this product as one the comparison reports as
        ' incompatible.
        ProductFileWrite(Path.Combine(Updates, "C"), "LATER", "1", Built, "99")
        Dim UpdateList = Product.DirectoryListGet({Updates})
        ' The comparison fills Compare on each update item and returns True here.
        Assert.That(Product.DirectoryComparison(Installed, UpdateList), [Is].True)
        Assert.That(UpdateList.Item.Select(Function(i) i.Code & " " & i.Compare.ToString), [Is].EquivalentTo({"PRODB IS_OLD_VERSION", "OTHER IS_NOT_INSTALLED", "LATER IS_INCOMPATIABLE"}))
        ' Rewriting A with the installed build date turns its comparison to the same version.
        ProductFileWrite(Path.Combine(Updates, "A"), "PRODB", "1", Built)
        UpdateList = Product.DirectoryListGet({Updates})
        Product.DirectoryComparison(Installed, UpdateList)
        Assert.That(UpdateList.Item.First(Function(i) i.Code = "PRODB").Compare, [Is].EqualTo(csDtoProductDirectoryItem.LS_ALCHEMY_PRODUCT_DIR_COMPARE.IS_SAME_VERSION))
    End Sub

    <Test>
    Public Sub AFolderWithoutADefinitionFileListsNoProduct()
        S = LocalSession.Start()
        Dim Product = S.Client.Fenteno.Product
        Dim Empty = NewFolder()
        Directory.CreateDirectory(Path.Combine(Empty, "X"))
        ' A .PRO file that holds no definition is passed over, so the listing is empty.
        File.WriteAllText(Path.Combine(Empty, "X", "X.PRO"), "not a definition")
        Assert.That(Product.DirectoryListGet({Empty}).Item, [Is].Empty)
        Dim Item As csDtoProductDirectoryItem = Nothing
        ' Details of the invalid file and of a file that does not exist both return False and
        ' leave Item null.
        Assert.That(Product.DirectoryDetailsGet(Path.Combine(Empty, "X"), "X.PRO", Item), [Is].False)
        Assert.That(Product.DirectoryDetailsGet(Path.Combine(Empty, "X"), "NONE.PRO", Item), [Is].False)
        Assert.That(Item, [Is].Null)
    End Sub

    <Test>
    Public Sub AnUninstalledProductLeavesTheDirectoryAndTheActiveProducts()
        S = LocalSession.Start("PRODB")
        Dim Product = S.Client.Fenteno.Product
        ' An unknown code and the Vision product both return False.
        Assert.That(S.Dismissing(Function() Product.Uninstall("NOPE")), [Is].False)
        Assert.That(S.Dismissing(Function() Product.Uninstall("Vision")), [Is].False)
        ' The code is given in lower case, yet PRODB is uninstalled.
        Assert.That(S.Dismissing(Function() Product.Uninstall("prodb")), [Is].True)
        Assert.That(Product.DirectoryListGet({""}).Item, [Is].Empty)
        ' Uninstalling removes PRODB from the directory listing and leaves Vision as the only
        ' active product.
        Assert.That(Product.ListGet(False, False, True, False).Item.Select(Function(i) i.Code), [Is].EqualTo({"Vision"}))
        ' Check now fails with True for PRODB.
        Assert.That(S.Client.LocalClient.Alchemy.Product.Check("PRODB"), [Is].True)
    End Sub

End Class
