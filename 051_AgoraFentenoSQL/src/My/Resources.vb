Imports System.Drawing

Namespace My.Resources

    ''' <summary>
    ''' The menu images of the designers (funnel, find, refresh, copy, cut, paste, delete2,
    ''' media_play_green, printer3). The first commit ships no image files: each is a blank
    ''' 16 x 16 placeholder.
    ''' </summary>
    Friend Module Resources
        ''' <summary>
        ''' Each call builds a new 16 x 16 bitmap, so every property read hands back a separate
        ''' Bitmap. Bitmap is IDisposable, and the caller owns the one it receives.
        ''' </summary>
        Private Function Blank() As Bitmap
            Return New Bitmap(16, 16)
        End Function
        ''' <summary>
        ''' Every property below has the same body, so all nine images come out identical and blank.
        ''' Giving one image real content means changing only that getter.
        ''' </summary>
        Friend ReadOnly Property funnel() As Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property find() As Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property refresh() As Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property copy() As Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property cut() As Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property paste() As Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property delete2() As Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property media_play_green() As Bitmap
            Get
                Return Blank()
            End Get
        End Property
        ''' <summary>
        ''' Because nothing is cached, reading the same property twice yields two distinct objects,
        ''' so they never compare equal by reference.
        ''' </summary>
        Friend ReadOnly Property printer3() As Bitmap
            Get
                Return Blank()
            End Get
        End Property
    End Module

End Namespace
