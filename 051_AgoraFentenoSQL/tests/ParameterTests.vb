Imports Agora.Fenteno.SQL

''' <summary>
''' RunSql's parameter list: the @names of the SQL, longest first, so that replacing @Region
''' cannot cut into @RegionCode.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ParameterTests

    <Test>
    Public Sub GetParmListPutsLongerNamesFirst()
        Dim Tool As New clsCommon
        Dim List = Tool.GetParmList("SELECT [A] FROM [B] WHERE [A] = @Region AND [C] = @RegionCode")
        Assert.That(List.Select(Function(p) p(0)).ToArray(), [Is].EqualTo({"@RegionCode", "@Region"}))
        Assert.That(Tool.GetParmList("SELECT [A] FROM [B]"), [Is].Null)
    End Sub

    ''' <summary>Show Parameters switched on where no setting is stored yet is still on at the next start.</summary>
    <Test>
    Public Sub ShowParametersIsKeptForTheNextStart()
        Dim Settings = Microsoft.Win32.Registry.CurrentUser
        Settings.DeleteSubKeyTree("Software\Vision\FentenoSQL", False)
        Try
            Dim Tool As New clsCommon With {.pShowParameters = True}
            Assert.That(New clsCommon().pShowParameters, [Is].True)
        Finally
            Settings.DeleteSubKeyTree("Software\Vision\FentenoSQL", False)
        End Try
    End Sub

End Class
