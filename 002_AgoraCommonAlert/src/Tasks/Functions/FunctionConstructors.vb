Namespace Tasks.Functions

    ' The constructor halves of the file-function steps: each names its step (a translation key),
    ' its Function_Types number and its image.

    Partial Public Class FunctionCopy
        ''' <summary>
        ''' Each constructor passes its translation key, its Function_Types value, an empty third
        ''' argument and the shared image path to the base constructor. Only the key and the type
        ''' value differ between the classes here.
        ''' </summary>
        Public Sub New()
            MyBase.New("@FILE_COPY", Function_Types.File_Copy, "", "Images/Function.gif")
        End Sub
    End Class

    Partial Public Class FunctionDate
        Public Sub New()
            MyBase.New("@FILE_DATE", Function_Types.File_Date, "", "Images/Function.gif")
        End Sub
    End Class

    Partial Public Class FunctionDateRelative
        ''' <summary>
        ''' FunctionDateRelative has its own key and its own Function_Types value, separate from
        ''' FunctionDate, though both use the same image.
        ''' </summary>
        Public Sub New()
            MyBase.New("@FILE_DATE_RELATIVE", Function_Types.File_Date_Relative, "", "Images/Function.gif")
        End Sub
    End Class

    Partial Public Class FunctionDelete
        ''' <summary>
        ''' The server tests create FunctionDelete and FunctionExists with this constructor and then
        ''' set Filename.
        ''' </summary>
        Public Sub New()
            MyBase.New("@FILE_DELETE", Function_Types.File_Delete, "", "Images/Function.gif")
        End Sub
    End Class

    Partial Public Class FunctionExists
        Public Sub New()
            MyBase.New("@FILE_EXISTS", Function_Types.File_Exists, "", "Images/Function.gif")
        End Sub
    End Class

    Partial Public Class FunctionRename
        Public Sub New()
            MyBase.New("@FILE_RENAME", Function_Types.File_Rename, "", "Images/Function.gif")
        End Sub
    End Class

    Partial Public Class FunctionTime
        Public Sub New()
            MyBase.New("@FILE_TIME", Function_Types.File_Time, "", "Images/Function.gif")
        End Sub
    End Class

End Namespace
