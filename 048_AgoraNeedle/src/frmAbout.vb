''' <summary>
''' Shows the about box. Synchronise, which ShowAbout calls before display, translates the form,
''' sets its icon and builds the licence text from the engine's serialisation details. That text
''' covers the developer mode, licensee, licensee number with a demo marker, supplier, expiry and
''' engine version. Closing the form clears NeedleMain.IsAboutFormShowing.
''' </summary>
Public Class frmAbout

    Public Sub Synchronise()

        NeedleMain.oAgora.FormTranslate(Me)
        Me.Text = NeedleMain.oAgora.Translate("@ABOUT")
        ' Needs the icon table loaded by NeedleMain.EnsureInitialised.
        Me.Icon = NeedleMain.ResourceManager.IconGet(NeedleMain.IconHashTable, "about", NeedleMain.DefaultIconStyle)

        Dim SerialisationDetails As Agora.Engine.csDtoSystemSerialisation
        Dim SerialisationInfo As New System.Text.StringBuilder


        lblCopyright.Text = NeedleMain.oAgora.Translate("@COPYRIGHTINFOR", Now.Year.ToString)
        SerialisationDetails = NeedleMain.oAgora.Direct.System.SerialisationDetailsGet

        With SerialisationDetails

            If .ModeDeveloper Then SerialisationInfo.Append(NeedleMain.oAgora.Translate("@VISION_DEV_MOD") & ControlChars.NewLine)
            SerialisationInfo.Append(NeedleMain.oAgora.Translate("@USER_END") & " : " & .Licensee & ControlChars.NewLine)
            SerialisationInfo.Append(NeedleMain.oAgora.Translate("@LICENSEE_NO") & " : ")
            If .ModeDemo Then SerialisationInfo.Append(NeedleMain.oAgora.Translate("@DEMO_MODE") & " / ")


            SerialisationInfo.Append(.LicenseeNo & ControlChars.NewLine)
            ' The supplier line appears only when a supplier is set.
            If .SoftwareSupplier <> "" Then SerialisationInfo.Append(NeedleMain.oAgora.Translate("@SOFT_SUPPLIER") & " : " & .SoftwareSupplier & ControlChars.NewLine)

            ' The expiry line is left out while ExpiryDate holds the default DateTime value.
            If .ExpiryDate <> Nothing Then
                SerialisationInfo.Append(NeedleMain.oAgora.Translate("@EXPIRY_DATE") & " : " & .ExpiryDate.ToString("D") & ControlChars.NewLine)
            End If

            SerialisationInfo.Append(NeedleMain.oAgora.Translate("@ENGINEVERSION") & " : " & NeedleMain.oAgora.Direct.LocalClient.Engine.System.EngineVersion & ControlChars.NewLine)

            lblLicenseInfo.Text = SerialisationInfo.ToString
        End With

    End Sub

    Private Sub frmAbout_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        NeedleMain.IsAboutFormShowing = False
    End Sub


    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
