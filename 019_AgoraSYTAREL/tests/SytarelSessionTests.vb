Imports Agora.SYTAREL

''' <summary>
''' SYTAREL with the engine started against its server tables and sample product (017's
''' src/Database scripts) in a MariaDB database of its own, through ODBC (driver "MariaDB
''' Unicode"). The engine's development-key check stays closed: the fixture begins from the state a
''' passed check leaves (the engine's Main run, the application recorded, its SystemStart) and the
''' gateway's Fenteno objects as its session start builds them after that check, as Needle's
''' tests do; SYTAREL's Needle and Agora facades are the ones a logon leaves.
''' </summary>
<TestFixture(), Apartment(Threading.ApartmentState.STA)>
Public Class SytarelSessionTests

    Inherits NeedleSession

    Protected Overrides ReadOnly Property DatabasePrefix As String
        Get
            Return "AGORA_SYTAREL_TEST_"
        End Get
    End Property

    ''' <summary>
    ''' A product connection's extension modules (SytarelExtensionModuleFacade): the generic module
    ''' is loaded by its file name from SYTAREL's folder and made ready for the connection.
    ''' </summary>
    <Test()>
    Public Sub ExtensionModuleIsLoadedByFileName()
        SytarelMain.oNeedle = Needle
        SytarelMain.oAgora = Needle.Agora
        SytarelMain.ConsoleTreeItemIconIndex = New VbmTreeIconIndex
        Dim Connection As New TreeItemConnection("Vision", "Vision", 0)
        SytarelMain.ConnectionData(0) = Connection
        ' The product's configuration with its defaults (no module of the ledger's own required), as
        ' the connection loads it when the product keeps no configuration file.
        Dim Configuration = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(FentenoConfiguration)), FentenoConfiguration)
        Dim DataField = GetType(FentenoConfiguration).GetField("Data", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        DataField.SetValue(Configuration, Activator.CreateInstance(DataField.FieldType, True))
        GetType(FentenoConfiguration).GetMethod("Initialise", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).Invoke(Configuration, Nothing)
        GetType(TreeItemConnection).GetField("_FentenoConfiguration", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Connection, Configuration)

        Dim Modules As New SytarelExtensionModuleFacade(0)

        Assert.That(Modules.Generic, [Is].Not.Null)
        Assert.That(Modules.Generic.GetType.FullName, [Is].EqualTo("Agora.SYTAREL.SytarelExtensionModule.SYTAREL.Processor"))
        Assert.That(Path.GetFileName(Modules.Generic.GetType.Assembly.Location), [Is].EqualTo("Agora.SYTAREL.SytarelExtensionModule.SYTAREL.dll"))
        Assert.That(Modules.Generic.ProductCode, [Is].EqualTo("Vision"))
        Assert.That(Modules.Fenteno, [Is].Null)
    End Sub

End Class
