''' <summary>
''' 表示控件实现了更改语言的方法。
''' </summary>
Public Interface ILanguageChangable
    ''' <summary>
    ''' 对本地化的控件更改语言。
    ''' </summary>
    Sub LanguageChange()
End Interface
