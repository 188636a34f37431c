''' <summary>
''' Routes language and translation requests either to a web service or to the local engine client,
''' and most members choose the route by checking _Agora.System.WebServiceMode on each call.
''' Initialize must run first, because every other member reads the shared _Agora reference. In
''' web-service mode the current language is cached in _WsLanguage and also sent to the service for
''' the session; locally it is read from and written to the engine's Translation setting. Form and
''' control translation collect keys, fetch all descriptions in one request and write them back in
''' the same order, while message translation looks up only keys that start with "@".
''' </summary>
Public Class csCulture

  ''' <summary>
  ''' Owner object set by Initialize and dereferenced by every other member, so Initialize must be
  ''' called before them.
  ''' </summary>
  Private _Agora As csAgora

  Friend Sub Initialize(ByRef pAgora As csAgora)
    _Agora = pAgora
  End Sub

  ''' <summary>
  ''' Current language in web-service mode only; it starts at 0 and changes only through the
  ''' Language setter, so the getter returns 0 in that mode until a language has been set.
  ''' </summary>
  Private _WsLanguage As Engine.csEngineConstants.LS_LANGUAGE = 0

  ''' <summary>
  ''' The getter reports any failure and returns 0; the setter reports a failure and leaves the
  ''' language as it was.
  ''' </summary>
  Public Property Language() As Engine.csEngineConstants.LS_LANGUAGE
    Get
      Try
        If _Agora.System.WebServiceMode Then
          Return _WsLanguage
        End If
        Return _Agora.LocalClient.Engine.Language.Translation
      Catch ex As Exception
        _Agora.Debug.ShowError(Me.GetType.FullName + "." + System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Return 0
      End Try
    End Get
    Set(value As Engine.csEngineConstants.LS_LANGUAGE)
      Try
        If _Agora.System.WebServiceMode Then
          ' Cached before the service call, so the getter returns the new value even if
          ' LanguageSet throws.
          _WsLanguage = value
          _Agora.WebService.LanguageSet(_Agora.System.SessionID, value)
        Else
          _Agora.LocalClient.Engine.Language.Translation = value
        End If
      Catch ex As Exception
        _Agora.Debug.ShowError(Me.GetType.FullName + "." + System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      End Try
    End Set
  End Property

  ''' <summary>
  ''' Stores a default language as the text of its integer value, e.g. a value whose integer is 3 is
  ''' stored as "3". Locally it also goes into client data under LS_LAN/Default, and in both modes
  ''' it is written to the current user's registry; exceptions are caught without a report.
  ''' </summary>
  Public Sub LanguageSetDefault(Value As Engine.csEngineConstants.LS_LANGUAGE)
    Try
      Dim sData As String = ""
      Dim sLang As String = CInt(Value).ToString
      If _Agora.System.WebServiceMode Then
      Else
        _Agora.LocalClient.Engine.Client.SetData("LS_LAN", "Default", sLang)
      End If
      ' When WinRegFind returns True, the Vision key is created under Software before the value is
      ' committed.
      If _Agora.LocalClient.Engine.Library.WinRegFind(Engine.csEngineConstants.LS_WINREG.IS_HKEY_CURRENT_USER, "Software\Vision\", "DefaultLang", sData) Then
        _Agora.LocalClient.Engine.Library.WinRegCreate(Engine.csEngineConstants.LS_WINREG.IS_HKEY_CURRENT_USER, "Software\", "Vision")
      End If
      _Agora.LocalClient.Engine.Library.WinRegCommit(Engine.csEngineConstants.LS_WINREG.IS_HKEY_CURRENT_USER, "Software\Vision", "DefaultLang", sLang)
    Catch ex As Exception

    End Try

  End Sub


#Region "Translation"
  ''' <summary>
  ''' Fills pTransList in place. In web-service mode the list is copied into the service stub type,
  ''' sent, and the answer copied back over the caller's list, so the ByRef argument carries the
  ''' results afterwards.
  ''' </summary>
  Public Function TransKeysGet(ByRef pTransList As Engine.csDtoTranslateList) As Boolean

    Try
      If _Agora.System.WebServiceMode Then
        Dim tmp As New WS.Stubs.Alrivik.csDtoTranslateList
        _Agora.Library.CloneObject(pTransList, tmp, Nothing)
        Dim res As Boolean = _Agora.WebService.LanguageTransKeysGet(_Agora.System.SessionID, tmp)
        _Agora.Library.CloneObject(tmp, pTransList, Nothing)
        Return res
      Else
        Return _Agora.LocalClient.DTO.Language.TransKeysGet(pTransList)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName + "." + System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    End Try

  End Function

  ''' <summary>
  ''' Helper that reads translation keys from forms and controls and writes descriptions back; in
  ''' this class only the web-service branches use it.
  ''' </summary>
  Public WindowsForms As New csCultureTranslateWinForm

  ''' <summary>
  ''' Setzt die Beschriebungen für alle Controls in pControl
  ''' </summary>
  Public Function TransWindowsControls(ByRef pControl As Windows.Forms.Control.ControlCollection) As Boolean
    ' &HFFFFFFFF marks "no language given", which makes the private method use the current
    ' Language.
    Return _TransWindowsControls(pControl, &HFFFFFFFF)
  End Function

  ''' <summary>
  ''' Setzt die Beschriebungen für alle Controls in pControl für die angegebene Sprache
  ''' </summary>
  ''' <param name="Language">Anzuzeigende Sprache</param>
  Public Function TransWindowsControls(ByRef pControl As Windows.Forms.Control.ControlCollection, Language As Engine.csEngineConstants.LS_LANGUAGE) As Boolean
    Return _TransWindowsControls(pControl, Language)
  End Function

  ''' <summary>
  ''' Both routes translate in one pass. The web-service route keeps request items in key order so
  ''' that description i belongs to key i. The local route switches the engine's language only for
  ''' the duration of the call.
  ''' </summary>
  Private Function _TransWindowsControls(ByRef pControl As Windows.Forms.Control.ControlCollection, Optional Language As Engine.csEngineConstants.LS_LANGUAGE = &HFFFFFFFF) As Boolean
    Try
      If _Agora.System.WebServiceMode Then
        Dim sKeys = WindowsForms.WinControlsGetKeys(pControl)
        Dim pTransList As New WS.Stubs.Alrivik.csDtoTranslateList
        ' One item per key: three keys give UBound 2 and items 0 to 2.
        ReDim pTransList.Item(UBound(sKeys))
        For i As Integer = 0 To UBound(sKeys)
          pTransList.Item(i) = New WS.Stubs.Alrivik.csDtoTranslationItem
          pTransList.Item(i).Code = sKeys(i)
        Next
        If Language = &HFFFFFFFF Then
          pTransList.LangaugeId = _Agora.Culture.Language
        Else
          pTransList.LangaugeId = Language
        End If

        ' The service fills Description on each item of pTransList in place.
        _Agora.WebService.LanguageTransKeysGet(_Agora.System.SessionID, pTransList)
        Dim sResult(UBound(pTransList.Item)) As String
        For i As Integer = 0 To UBound(pTransList.Item)
          sResult(i) = pTransList.Item(i).Description
        Next
        Call WindowsForms.WinControlsSetDescriptions(pControl, sKeys, sResult)
      Else
        ' Creates a local engine client on demand and loads its client registration before first
        ' use.
        If _Agora.LocalClient Is Nothing Then
          _Agora.LocalClient = New Engine.csAgora
          _Agora.LocalClient.Engine.System.ReadClientRegister()
        End If
        ' Saves the engine's language so that an explicit Language affects only this call; it is
        ' restored after TransControls.
        Dim tmpLangId As Engine.csEngineConstants.LS_LANGUAGE = _Agora.LocalClient.Engine.Language.Translation
        If Language <> &HFFFFFFFF Then
          _Agora.LocalClient.Engine.Language.Translation = Language
        End If
        _Agora.LocalClient.Engine.Language.TransControls(pControl)
        _Agora.LocalClient.Engine.Language.Translation = tmpLangId
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName + "." + System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Return False
    End Try

    Return True
  End Function

  ''' <summary>
  ''' Setzt die Beschriebungen der Controls im pForm Array
  ''' </summary>
  Public Function TransWindowsForm(ByRef pForm As Windows.Forms.Form) As Boolean

    Return _TransWindowsForm(pForm)
  End Function

  ''' <summary>
  ''' Setzt die Beschriebungen der Controls im pForm Array für die angegebene Sprache
  ''' </summary>
  ''' <param name="pForm">Anzuzeigende Form</param>
  ''' <param name="Language">Anzuzeigende Sprache</param>
  Public Function TransWindowsForm(ByRef pForm As Windows.Forms.Form, Language As Engine.csEngineConstants.LS_LANGUAGE) As Boolean

    Return _TransWindowsForm(pForm, Language)
  End Function
  ''' <summary>
  ''' Turns off autoscaling on the form and on each top-level child, and translates each child's
  ''' controls in the current Language, because no language is passed here. A child that is not a
  ''' ContainerControl fails the cast and is skipped by the empty Catch.
  ''' </summary>
  Private Sub _TransWindowsFormPrepare(frm As Windows.Forms.Form)
    frm.AutoScaleMode = Windows.Forms.AutoScaleMode.None
    For i As Integer = 0 To frm.Controls.Count - 1
      Try
        Dim c As Windows.Forms.ContainerControl = frm.Controls(i)
        c.AutoScaleMode = Windows.Forms.AutoScaleMode.None
        _TransWindowsControls(c.Controls)
      Catch ex As Exception

      End Try

    Next
    frm.SizeGripStyle = Windows.Forms.SizeGripStyle.Hide
  End Sub
  ''' <summary>
  ''' Preparation runs before the Try block, so a failure there is not reported by this method's
  ''' Catch.
  ''' </summary>
  Private Function _TransWindowsForm(ByRef pForm As Windows.Forms.Form, Optional Language As Engine.csEngineConstants.LS_LANGUAGE = &HFFFFFFFF) As Boolean
    _TransWindowsFormPrepare(pForm)
    Try
      If _Agora.System.WebServiceMode Then
        ' Keys come from the whole form rather than from a single control collection.
        Dim sKeys = WindowsForms.WinFormGetKeys(pForm)
        Dim pTransList As New WS.Stubs.Alrivik.csDtoTranslateList
        ReDim pTransList.Item(UBound(sKeys))
        For i As Integer = 0 To UBound(sKeys)
          pTransList.Item(i) = New WS.Stubs.Alrivik.csDtoTranslationItem
          pTransList.Item(i).Code = sKeys(i)
        Next
        If Language = &HFFFFFFFF Then
          pTransList.LangaugeId = _Agora.Culture.Language
        Else
          pTransList.LangaugeId = Language
        End If

        _Agora.WebService.LanguageTransKeysGet(_Agora.System.SessionID, pTransList)
        Dim sResult(UBound(pTransList.Item)) As String
        For i As Integer = 0 To UBound(pTransList.Item)
          sResult(i) = pTransList.Item(i).Description
        Next
        Call WindowsForms.WinFormSetDescriptions(pForm, sKeys, sResult)
      Else
        If _Agora.LocalClient Is Nothing Then
          _Agora.LocalClient = New Engine.csAgora
          _Agora.LocalClient.Engine.System.ReadClientRegister()
        End If
        ' Saves the engine's language so that an explicit Language applies only to this TransForm
        ' call.
        Dim tmpLangId As Engine.csEngineConstants.LS_LANGUAGE = _Agora.LocalClient.Engine.Language.Translation
        If Language <> &HFFFFFFFF Then
          _Agora.LocalClient.Engine.Language.Translation = Language
        End If
        _Agora.LocalClient.Engine.Language.TransForm(pForm)
        _Agora.LocalClient.Engine.Language.Translation = tmpLangId
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName + "." + System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Return False
    End Try

    Return True
  End Function

#End Region

#Region "List"
  ''' <summary>
  ''' The web-service result is cloned into the engine DTO type, so callers get an
  ''' Engine.csDtoLanguageList in both modes; the method returns Nothing after reporting an error.
  ''' </summary>
  Public Function ListGet() As Engine.csDtoLanguageList

    Try
      If _Agora.System.WebServiceMode Then
        Dim tmp = _Agora.WebService.LanguageListGet(_Agora.System.SessionID)
        Dim res As New Engine.csDtoLanguageList
        _Agora.Library.CloneObject(tmp, res, Nothing)
        Return res
      Else
        Return _Agora.LocalClient.DTO.Language.ListGet
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName + "." + System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    End Try

    Return Nothing
  End Function

#End Region

#Region "TransMes"
  ''' <summary>
  ''' Overloads for zero to five placeholder values; each forwards to _TransMes, and any parameters
  ''' it does not pass stay Nothing.
  ''' </summary>
  Public Function TransMes(LanguageKey As String) As String
    Return _TransMes(LanguageKey)
  End Function

  Public Function TransMes(LanguageKey As String, p1 As String) As String
    Return _TransMes(LanguageKey, p1)
  End Function

  Public Function TransMes(LanguageKey As String, p1 As String, p2 As String) As String
    Return _TransMes(LanguageKey, p1, p2)
  End Function

  Public Function TransMes(LanguageKey As String, p1 As String, p2 As String, p3 As String) As String
    Return _TransMes(LanguageKey, p1, p2, p3)
  End Function

  Public Function TransMes(LanguageKey As String, p1 As String, p2 As String, p3 As String, p4 As String) As String
    Return _TransMes(LanguageKey, p1, p2, p3, p4)
  End Function

  Public Function TransMes(LanguageKey As String, p1 As String, p2 As String, p3 As String, p4 As String, p5 As String) As String
    Return _TransMes(LanguageKey, p1, p2, p3, p4, p5)
  End Function

  Private Function _TransMes(LanguageKey As String, Optional ByRef p1 As String = Nothing, Optional ByRef p2 As String = Nothing, Optional ByRef p3 As String = Nothing, Optional ByRef p4 As String = Nothing, Optional ByRef p5 As String = Nothing) As String
    Try
      If Left(LanguageKey, 1) <> "@" Then
        Return LanguageKey
      End If
      If _Agora.System.WebServiceMode Then
        Dim pTransList As New Engine.csDtoTranslateList
        ' In the session's language, as the form and control translations send it.
        pTransList.LangaugeId = _Agora.Culture.Language
        ' The request holds exactly one item, so its answer is read back from index 0.
        Dim item = pTransList.Add(LanguageKey)
        If p1 IsNot Nothing Then
          ' ReDim Preserve grows Parms to the index of the parameter being added, keeping earlier
          ' values; p1 and p3 alone give slots 0 and 2.
          ReDim Preserve item.Parms(0)
          item.Parms(0) = New Engine.csDtoTranslationParms()
          item.Parms(0).Value = p1.ToString()
        End If
        If p2 IsNot Nothing Then
          ReDim Preserve item.Parms(1)
          item.Parms(1) = New Engine.csDtoTranslationParms()
          item.Parms(1).Value = p2.ToString()
        End If
        If p3 IsNot Nothing Then
          ReDim Preserve item.Parms(2)
          item.Parms(2) = New Engine.csDtoTranslationParms()
          item.Parms(2).Value = p3.ToString()
        End If
        If p4 IsNot Nothing Then
          ReDim Preserve item.Parms(3)
          item.Parms(3) = New Engine.csDtoTranslationParms()
          item.Parms(3).Value = p4.ToString()
        End If
        If p5 IsNot Nothing Then
          ReDim Preserve item.Parms(4)
          item.Parms(4) = New Engine.csDtoTranslationParms()
          item.Parms(4).Value = p5.ToString()
        End If
        ' A parameter value that is still Nothing becomes an empty string before the request is
        ' sent.
        If item.Parms IsNot Nothing Then
          For i = 0 To UBound(item.Parms)
            If item.Parms(i).Value Is Nothing Then
              item.Parms(i).Value = ""
            End If
          Next
        End If
        ' Goes through TransKeysGet, which copies the list into the stub type and back, so the
        ' Description is filled on the local list.
        TransKeysGet(pTransList)
        Return pTransList.Item(0).Description
      Else
        ' The local route passes the key and all five parameters on, including the "@" prefix
        ' check result already applied above.
        Return _Agora.LocalClient.DTO.Language.TransMes(LanguageKey, p1, p2, p3, p4, p5)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName + "." + System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Return "???" & LanguageKey
    End Try

  End Function

  ''' <summary>
  ''' Unlike TransMes there is no "@" check and there are no parameters: the key goes straight to
  ''' the service or the local engine, and any error returns "???" followed by the key.
  ''' </summary>
  Public Function TransMesPlus(LanguageKey As String) As String
    Try
      If _Agora.System.WebServiceMode Then
        Return _Agora.WebService.LanguageTransMes(_Agora.System.SessionID, LanguageKey)
      Else
        Return _Agora.LocalClient.DTO.Language.TransMesPlus(LanguageKey)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName + "." + System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Return "???" & LanguageKey
    End Try
  End Function

#End Region

End Class
