Option Strict On

Imports System.IO
Imports Agora.Common.Base

''' <summary>
''' Needle's view of an icon file holding several images: the shared CommonIconManager reads the
''' file, and FindIcon picks the image by Needle's style names. The first eight styles keep the
''' values of CommonIconStyle; the other names the callers use stand for one of those eight by the
''' size their callers show.
''' </summary>
Public Class IconManager
    Inherits CommonIconManager

    Public Enum IconStyle
        TrueColour16 = CommonIconStyle.TrueColour16
        TrueColour24 = CommonIconStyle.TrueColour24
        TrueColour32 = CommonIconStyle.TrueColour32
        TrueColour48 = CommonIconStyle.TrueColour48
        Xp16 = CommonIconStyle.Xp16
        Xp24 = CommonIconStyle.Xp24
        Xp32 = CommonIconStyle.Xp32
        Xp48 = CommonIconStyle.Xp48
        ' Sixteen pixels: list, tree, menu and toolbar images.
        Small = Xp16
        Small16 = Xp16
        Icon16 = Xp16
        Icon16x16 = Xp16
        Img16x16 = Xp16
        S16X16 = Xp16
        SmallTransparent = Xp16
        StandardSmall = Xp16
        TeamBudgets16 = Xp16
        ColourXpTbSeven = Xp16
        Tree = Xp16
        All = Xp16
        Classic16 = TrueColour16
        Classic = TrueColour16
        ' Twenty-four pixels.
        Small24 = Xp24
        Size24x24 = Xp24
        ' Thirty-two pixels: window, dialog and large list icons.
        Normal = Xp32
        Standard = Xp32
        Medium = Xp32
        Medium32 = Xp32
        Large = Xp32
        Log_32x32 = Xp32
        Form = Xp32
        Dialog = Xp32
        Component = Xp32
        Root = Xp32
        ColourXpSeven = Xp32
    End Enum

    Public Sub New(ByVal ResourceStream As Stream)
        MyBase.New(ResourceStream)
    End Sub

    Public Sub New(ByVal FileName As String)
        MyBase.New(FileName)
    End Sub

    Public Overloads Function FindIcon(ByVal Style As IconStyle) As Drawing.Icon
        Return MyBase.FindIcon(CType(Style, CommonIconStyle))
    End Function

End Class
