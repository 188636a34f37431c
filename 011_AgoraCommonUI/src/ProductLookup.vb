' Lets a caller pick a product from a modal list and get its code back. Show opens
' ProductLookupForm and passes itself as both the product-list interface and the translation
' interface. The form then calls back GetDetails to fill its list, SetProduct and CloseForm on OK,
' CloseForm on Cancel, and Help for the selected item. _ProductCode and _Cancelled carry the state
' between these callbacks and Show: _Cancelled stays True unless SetProduct accepts a code. The cs
' classes are plain data holders that carry the product list to the form.
Imports Agora.Gateway
Imports Agora.Engine
Imports Agora.Common.UI.Base

''' <summary>
''' Holds one product row for the form. GetDetails copies these fields from the matching entry in
''' the gateway's product list.
''' </summary>
Public Class csProductLookupDetailsItem
    Public Code As String
    Public FentenoCode As String
    Public AlriVikubCode As String
    Public Description As String
    Public Version As String
    Public IconSmall() As Byte
    Public IconLarge() As Byte
    Public AccessDenied As Boolean
End Class

Public Class csProductLookupDetailsList
    Private _Count As Integer = 0
    Public Item() As csProductLookupDetailsItem

    ''' <summary>
    ''' Each call grows Item by one slot and returns the new, empty item for the caller to fill.
    ''' _Count is recomputed from Item.Length, so it always matches the array. ReDim Preserve copies
    ''' the whole array on every call, so building n items copies the array n times.
    ''' </summary>
    Public Function Add() As csProductLookupDetailsItem
        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = Item.Length + 1
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csProductLookupDetailsItem
        Return Item(_Count - 1)
    End Function
End Class

Public Class csProductLookupDetails
    ''' <summary>
    ''' The form preselects the product whose Code equals this value.
    ''' </summary>
    Public DefaultProductCode As String
    Public Products As New csProductLookupDetailsList
End Class

Public Class ProductLookup
    Implements inProductListInterface
    Implements Agora.Common.UI.Base.ITranslateInterface

    '----------------------------------------------------------------------------------
    'Class level variables
    '----------------------------------------------------------------------------------
    Private _Win As ProductLookupForm
    Private _ProductCode As String = ""
    ''' <summary>
    ''' This starts as True so that any path which never reaches SetProduct counts as a cancel.
    ''' </summary>
    Private _Cancelled As Boolean = True
    Private _Agora As Gateway.csAgora

    '----------------------------------------------------------------------------------
    'Initialise
    '----------------------------------------------------------------------------------
    Public Sub New(ByRef Agora As Gateway.csAgora)
        _Agora = Agora
    End Sub

    '----------------------------------------------------------------------------------
    'Show the product lookup form
    '----------------------------------------------------------------------------------
    Public Function Show(ByRef ProductCode As String) As Boolean

        '1
        _Cancelled = True
        Try

            '2
            _ProductCode = Trim(ProductCode)
            _Cancelled = True

            '3
            _Win = New ProductLookupForm
            ' The same object serves both interfaces. ShowDialog blocks until CloseForm closes the
            ' form, and meanwhile the form's Load calls GetDetails, which reads the trimmed
            ' _ProductCode to preselect the current product.
            _Win.SetInterface(Me, Me)
            _Win.ShowDialog()
            _Win.Dispose()

            '4
            If _Cancelled = False Then
                ' The ByRef argument is updated only after SetProduct has accepted a code. On a
                ' cancel the caller's value is left exactly as passed, untrimmed.
                ProductCode = _ProductCode
            End If

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            ' Any error counts as a cancel, so Show returns False.
            _Cancelled = True
        End Try

        '5
        Return (Not (_Cancelled))
    End Function

    '----------------------------------------------------------------------------------
    'Close the form
    '----------------------------------------------------------------------------------
    Private Sub CloseForm() Implements inProductListInterface.CloseForm
        ' Closing the dialog is what makes ShowDialog in Show return.
        _Win.Close()
    End Sub

    '----------------------------------------------------------------------------------
    'Help..
    '----------------------------------------------------------------------------------
    Private Sub Help(ByVal ProductCode As String) Implements inProductListInterface.Help

        '1
        If (_Agora.LocalClient Is Nothing) Then Exit Sub

        '2
        _Agora.LocalClient.Engine.Library.HelpBasedOnProductCode(ProductCode, False)
    End Sub

    '----------------------------------------------------------------------------------
    'Set the product
    '----------------------------------------------------------------------------------
    Private Function SetProduct(ByVal ProductCode As String) As Boolean Implements inProductListInterface.SetProduct
        ' The code is stored even when it is invalid, but Show copies it back only when _Cancelled
        ' is False. Returning False keeps the form open, because cmOK closes it only on True.
        _ProductCode = ProductCode
        If (_Agora.Fenteno.Product.IsValid(ProductCode)) Then
            _Cancelled = False
            Return True
        End If
        _Cancelled = True
        Return False

    End Function

    '----------------------------------------------------------------------------------
    'Sort out the labels and such like
    '----------------------------------------------------------------------------------
    Private Sub TranslateWindowsForm(ByRef WinForm As System.Windows.Forms.Form) Implements Agora.Common.UI.Base.ITranslateInterface.TranslateWindowsForm
        ' Hands the whole form to _Agora.Culture for translation. The form calls this after it has
        ' built its list.
        _Agora.Culture.TransWindowsForm(WinForm)
    End Sub

    '----------------------------------------------------------------------------------
    'Translate
    '----------------------------------------------------------------------------------
    Private Function TransMes(ByVal LanguageKey As String, Optional ByRef p1 As Object = Nothing, Optional ByRef p2 As Object = Nothing, Optional ByRef p3 As Object = Nothing, Optional ByRef p4 As Object = Nothing, Optional ByRef p5 As Object = Nothing) As String Implements Agora.Common.UI.Base.ITranslateInterface.TransMes
        ' The optional ByRef parameters are passed straight through to _Agora.Culture.TransMes.
        Return _Agora.Culture.TransMes(LanguageKey, p1, p2, p3, p4, p5)
    End Function

    '----------------------------------------------------------------------------------
    'Translate
    '----------------------------------------------------------------------------------
    Private Function TransMesPlus(ByVal LanguageKey As String) As String Implements Agora.Common.UI.Base.ITranslateInterface.TransMesPlus
        Return _Agora.Culture.TransMesPlus(LanguageKey)
    End Function

    '----------------------------------------------------------------------------------
    Private Function GetDetails() As csProductLookupDetails Implements inProductListInterface.GetDetails
        Dim r As New csProductLookupDetails
        Dim Plist As csDtoProductList
        Dim p As csProductLookupDetailsItem

        '----------------------------------------------------------------------------------
        'Get a list of the products available to the client
        '----------------------------------------------------------------------------------
        Try

            '1
            If _ProductCode = "" Then
                ' Both branches give the form the code that Show received, trimmed.
                r.DefaultProductCode = ""
            Else
                r.DefaultProductCode = _ProductCode
            End If

            '2
            Plist = _Agora.Fenteno.Product.ListGet(True, True, True, False)

            '4
            For i As Integer = 0 To UBound(Plist.Item)
                ' Each product appends one item through Add. That item takes the product's codes,
                ' description, version, both icon byte arrays and the denied flag from its
                ' permissions.
                p = r.Products.Add
                p.Code = Plist.Item(i).Code
                p.FentenoCode = Plist.Item(i).FentenoCode
                p.AlriVikubCode = Plist.Item(i).AlriVikubCode
                p.Description = Plist.Item(i).Description
                p.Version = Plist.Item(i).Version
                p.IconSmall = Plist.Item(i).Branding.IconSmall
                p.IconLarge = Plist.Item(i).Branding.IconLarge
                p.AccessDenied = Plist.Item(i).Permissions.Denied
            Next

            '5
        Catch ex As Exception
            ' On an error the details gathered so far are still returned, so the form shows a
            ' partial list.
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try

        '6
        Return (r)

    End Function

End Class
