Imports System.IO

''' <summary>
''' Product definition files for the product directory's tests: Code.PRO (description Code in
''' capitals) in the layout the engine's ConnectSettingsLoad reads, as LocalSession.ProductPrepare
''' writes its product's, with the version, build date and base application version given.
''' </summary>
Public Module ProductFiles

    Public Sub ProductFileWrite(ByVal Folder As String, ByVal Code As String, ByVal Version As String, ByVal Compiled As Date, Optional ByVal BaseVersion As String = "")
        Directory.CreateDirectory(Folder)
        Using W As New BinaryWriter(File.Create(Path.Combine(Folder, Code & ".PRO")))
            Dim Text = Sub(t As String)
                           W.Write(CShort(t.Length))
                           W.Write(t.ToCharArray())
                       End Sub
            Text("RENVEREX ALCHEMY PRODUCT DEF") : Text("1") : W.Write(CShort(0))
            Text(Code) : Text(Code.ToUpper) : Text(Version) : Text("MYSQL") : W.Write(4) : Text("Tester") : W.Write(3)
            Text("") : Text("") : Text("agora") : Text("")
            W.Write(0) : Text("") : W.Write(Compiled.ToOADate())
            For i = 1 To 7 : Text("") : Next
            Text(BaseVersion)
            W.Write(Compiled.ToOADate()) : W.Write(0)
            W.Write(0) : W.Write(0) : W.Write(CShort(0))
            For i = 1 To 20 : W.Write(CShort(0)) : Next
        End Using
    End Sub

End Module
