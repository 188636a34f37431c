' Declares a contract for looking up translated text by language key and for translating a whole
' Windows Forms form.
Namespace Global.Agora.Common.UI.Base

Public Interface ITranslateInterface

    Function TransMesPlus(ByVal LanguageKey As String) As String

    ''' <summary>
    ''' The five optional arguments default to Nothing and are passed by reference, so a caller may
    ''' supply any number from zero to five.
    ''' </summary>
    Function TransMes(ByVal LanguageKey As String, _
                      Optional ByRef p1 As Object = Nothing, _
                      Optional ByRef p2 As Object = Nothing, _
                      Optional ByRef p3 As Object = Nothing, _
                      Optional ByRef p4 As Object = Nothing, _
                      Optional ByRef p5 As Object = Nothing) As String

    Sub TranslateWindowsForm(ByRef WinForm As System.Windows.Forms.Form)

End Interface

End Namespace
