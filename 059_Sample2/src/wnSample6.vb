Imports Agora.CommonUI
Imports Agora.Engine
Imports Agora.Gateway

Namespace Sample2
Public Class wnSample6

    ''' <summary>
    ''' Builds a sample query with German filter values, converts them to neutral form and shows
    ''' each feedback entry.
    ''' </summary>
    Private Sub cmConvertQueryToNeutral_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmConvertQueryToNeutral.Click

        '
        ' Purpose: This routine will demonstrate the
        '          ConvertFilterValueToLanguageNeutralState functional
        '          routine.
        Dim csDtoQueryFeedBackList As csDtoQueryFeedBackList
        Dim oQueryItem As csDtoQueryItem
        Dim i As Short

        Try


            '
            ' Create a new query object
            oQueryItem = New csDtoQueryItem( _
                                        csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_LINK, "SS5", "LA")
            '
            ' Add the filters to this query
            oQueryItem.FilterList.Add("DbC", BusinessUnit, "")
            '
            ' Add The 'Main' code
            oQueryItem.TableCode = "LA"
            '
            ' Add two Filters to the query.
            ' Note: these filters must be stated in the natural language format.
            oQueryItem.FilterList.Add("/LA/CA/AccTyp", "K", "") ' the account type
            ' These are the German values; the reverse demo uses "C" and "D" for the same two
            ' filters.
            oQueryItem.FilterList.Add("/LA/DC", "S", "")        ' the debit or credit indicator

            '
            ' Now convert the stated GERMAN filters to the language neutral format.
            csDtoQueryFeedBackList = oAgora.Fenteno.Query.ConvertFilterValuesToNeutral( _
                                                        csEngineConstants.LS_LANGUAGE.GERMAN, _
                                                        oQueryItem)
            ' Item is Nothing when there is no feedback, and then nothing is shown.
            If Not csDtoQueryFeedBackList.Item Is Nothing Then

                ' The index is a Short, so more than 32767 feedback entries would overflow it.
                For i = 0 To csDtoQueryFeedBackList.Item.Length - 1

                    MsgBox(csDtoQueryFeedBackList.Item(i).UserMessage & vbLf & _
                           csDtoQueryFeedBackList.Item(i).DeveloperMessage)
                Next


                Exit Sub
            End If


        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Exclamation)

        End Try

    End Sub

    ''' <summary>
    ''' Builds the same query with neutral filter values and converts them to German.
    ''' </summary>
    Private Sub cmConvertQueryToGerman_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmConvertQueryToGerman.Click
        '
        ' Purpose: This routine will demonstrate the
        '          ConvertFilterValueToLanguage functional
        '          routine.
        Dim csDtoQueryFeedBackList As csDtoQueryFeedBackList
        Dim oQueryItem As csDtoQueryItem
        Dim i As Short

        Try


            '
            ' Create a new query object
            oQueryItem = New csDtoQueryItem( _
                                        csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_LINK, "SS5", "LA")
            '
            ' Add the filters to this query
            oQueryItem.FilterList.Add("DbC", BusinessUnit, "")
            '
            ' Add The 'Main' code
            oQueryItem.TableCode = "LA"
            '
            ' Add two Filters to the query.
            ' Note: these filters must be stated in the language neutral format.
            oQueryItem.FilterList.Add("/LA/CA/AccTyp", "C", "") ' the account type
            ' These are the neutral values; the reverse demo uses "K" and "S" for the same two
            ' filters.
            oQueryItem.FilterList.Add("/LA/DC", "D", "")        ' the debit or credit indicator

            '
            ' Now convert the stated filters to the GERMAN language format.
            csDtoQueryFeedBackList = oAgora.Fenteno.Query.ConvertFilterValuesToLanguage( _
                                                        csEngineConstants.LS_LANGUAGE.GERMAN, _
                                                        oQueryItem)
            If Not csDtoQueryFeedBackList.Item Is Nothing Then

                For i = 0 To csDtoQueryFeedBackList.Item.Length - 1

                    MsgBox(csDtoQueryFeedBackList.Item(i).UserMessage & vbLf & _
                           csDtoQueryFeedBackList.Item(i).DeveloperMessage)
                Next


                Exit Sub
            End If


        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Exclamation)

        End Try
    End Sub

    Private Sub CmLanguageSetGerman_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmLanguageSetGerman.Click
        Try
            '
            ' Set the language
            oAgora.Culture.Language = csEngineConstants.LS_LANGUAGE.GERMAN

            ' The language must be set before translating, so the captions and the following
            ' message both come out in the new language.
            Call TranslateFormObjects()

            MsgBox(oAgora.Culture.TransMes("@CONV_SUCES_MSG"), MsgBoxStyle.Information)
        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Exclamation)

        End Try

    End Sub

    Private Sub cmLanguageSetEnglish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmLanguageSetEnglish.Click
        Try
            '
            ' Set the language
            oAgora.Culture.Language = csEngineConstants.LS_LANGUAGE.ENGLISH

            ' Same order as the German handler: set the language, translate, then show the
            ' translated message.
            Call TranslateFormObjects()

            MsgBox(oAgora.Culture.TransMes("@CONV_SUCES_MSG"), MsgBoxStyle.Information)
        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Exclamation)

        End Try

    End Sub

    Private Sub wnSample6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Initialize must run before the installed list is shown; translation runs last so it
        ' covers the controls as loaded.
        Try
            '
            ' Initialise the 'updates' control
            Call ucFentenoUpdates.Initialize(oAgora)
            '
            ' Now load the installed information, if any
            Call ucFentenoUpdates.DisplayInstalledAlrivik()
            '
            ' Let's translate all objects
            Call TranslateFormObjects()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Errors are caught and shown here, so a caller's success message still appears even when
    ''' translation fails.
    ''' </summary>
    Private Sub TranslateFormObjects()
        '
        ' Purpose: This routine will translate the objects on this form
        '          according to the current language   

        Try

            Call oAgora.Culture.TransWindowsForm(Me)
            ' The updates control's own child controls are translated in a separate call.
            Call oAgora.Culture.TransWindowsControls(ucFentenoUpdates.Controls)


        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Exclamation)

        End Try

    End Sub


    Private Sub ucFentenoUpdates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ucFentenoUpdates.Load

    End Sub

    Private Sub cmTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmTest.Click

    End Sub
End Class
End Namespace
