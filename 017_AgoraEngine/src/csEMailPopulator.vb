#Region " Compile Options "

Option Explicit On
Option Strict Off

#End Region

'This class exists in VelveviaMail as VelveviaEmailControlPopulator.  We need to duplicate it here so that we can
'change email settings in Velvevia while the Agora site still has its own settings.

Public Class csEMailPopulator

#Region " Enumerations "

	''' <summary>
	''' These values go into the mail component's MailSystem; Update stores the names MAPI, SMTP,
	''' VIM or LOTUS, not these numbers.
	''' </summary>
	Public Enum LS_EMAIL_TYPE As Integer
		IS_MAPI = 0
		IS_SMTP = 1
		IS_VIM = 2
		IS_LOTUS = 3
	End Enum

#End Region

	''' <summary>
	''' Initialize must set this before Populate, CheckAllData or Update is called, since every one
	''' of them goes through it.
	''' </summary>
	Private EngineBase As csEngineBase

#Region " Initialize "

	Friend Sub Initialize(ByRef pEngineBase As csEngineBase)

		EngineBase = pEngineBase

	End Sub

#End Region

	''' <summary>
	''' A True result from ClientFind takes the default value; only a False result uses the text
	''' read into txt.
	''' </summary>
	Public Sub Populate(ByRef oEMail As Object)
		' Fill WITH DATA

		Const mscModName As String = "VelveviaEmailPopulator.Populate"

		Dim txt As String = ""

		With oEMail


			'Determine the mail system to use.  This will have been set from the detect functions
			'of the EMail control OR client setup.
			If EngineBase.ClientFind("LS_MAL", "MailClient", txt) Then
				' With no stored mail client, SMTP is assumed.
				.MailSystem = LS_EMAIL_TYPE.IS_SMTP
			Else
				' The numeric codes 1, 10 and 2 are read alongside the names, but Lotus is only
				' recognised by name.
				Select Case Trim(UCase(txt))
					Case "MAPI", "1"
						.MailSystem = LS_EMAIL_TYPE.IS_MAPI
					Case "SMTP", "10"
						.MailSystem = LS_EMAIL_TYPE.IS_SMTP
					Case "VIM", "2"
						.MailSystem = LS_EMAIL_TYPE.IS_VIM
					Case "LOTUS"
						.MailSystem = LS_EMAIL_TYPE.IS_LOTUS
					Case Else
						' In silent running an unknown setting falls back to SMTP without any
						' message.
						If Not EngineBase.ec.SilentRunning Then
							MsgBox("Invalid Mail setting in VelveviaEmailPopulator.Populate check " & txt, MsgBoxStyle.Critical)
						End If
						.MailSystem = LS_EMAIL_TYPE.IS_SMTP
				End Select
			End If


			If .MailSystem = LS_EMAIL_TYPE.IS_MAPI Then

				'MAPI server
				'ProfileName property
				If EngineBase.ClientFind("LS_MAL", "ProfileName", txt) Then
					.ProfileName = ""
				Else
					.ProfileName = txt
				End If

				'TimeOut property
				If EngineBase.ClientFind("LS_MAL", "Timeout", txt) Then
					.TimeOut = 30
				Else
					' CShort throws on text that is not numeric or lies outside -32768 to 32767.
					.TimeOut = CShort(txt)
				End If

				'TestPassed property
				If EngineBase.ClientFind("LS_MAL", "PassedTest", txt) Then
					' TestPassed is read last so that CheckAllData sees every field already loaded
					' for this mail system.
					.TestPassed = False
				Else
					' Any stored value starting with Y counts, but a stored Yes still gives False
					' when CheckAllData finds a required field empty.
					If UCase(Left(Trim(txt), 1)) = "Y" Then
						.TestPassed = CheckAllData(oEMail)
					Else
						.TestPassed = False
					End If
				End If

			End If

			If .MailSystem = LS_EMAIL_TYPE.IS_SMTP Then

				'SMTP server
				'TimeOut property
				If EngineBase.ClientFind("LS_MAL", "Timeout", txt) Then
					.TimeOut = 30
				Else
					.TimeOut = CShort(txt)
				End If

				'ServerName property
				If EngineBase.ClientFind("LS_MAL", "SMTPServer", txt) Then
					.ServerName = ""
				Else
					.ServerName = txt
				End If

				'SMTPPortNumber property
				If EngineBase.ClientFind("LS_MAL", "SMTPPort", txt) Then
					' Defaults are 25 for SMTP and 110 for POP; CheckAllData rejects a port of 0.
					.SMTPPortNumber = 25
				Else
					.SMTPPortNumber = CShort(txt)
				End If

				'POPPortNumber property
				If EngineBase.ClientFind("LS_MAL", "POPPort", txt) Then
					.POPPortNumber = 110
				Else
					.POPPortNumber = CShort(txt)
				End If

				'UserName property
				If EngineBase.ClientFind("LS_MAL", "MAIL_USERNAME", txt) Then
					.UserName = ""
				Else
					.UserName = txt
				End If

				'Password property
				If EngineBase.ClientFind("LS_MAL", "MAIL_PASSWORD", txt) Then
					.Password = ""
				Else
					' Stored encoded by SecretCode in Update, so both must stay paired.
					.Password = EngineBase.SecretDecode(txt)
				End If

				'ReplyAddress property
				If EngineBase.ClientFind("LS_MAL", "MAIL_REPLY", txt) Then
					.ReplyAddress = ""
				Else
					.ReplyAddress = txt
				End If

				'TestPassed property
				If EngineBase.ClientFind("LS_MAL", "PassedTest", txt) Then
					.TestPassed = False
				Else
					If UCase(Left(Trim(txt), 1)) = "Y" Then
						.TestPassed = CheckAllData(oEMail)
					Else
						.TestPassed = False
					End If
				End If

			End If

			If .MailSystem = LS_EMAIL_TYPE.IS_LOTUS Then

				'ServerName property
				If EngineBase.ClientFind("LS_MAL", "LOTUS_SERVER", txt) Then
					' Nothing counts as empty in CheckAllData, because Trim turns it into an empty
					' string.
					.ServerName = Nothing
				Else
					.ServerName = txt
				End If

				'UserName property
				If EngineBase.ClientFind("LS_MAL", "LOTUS_FILE", txt) Then
					.UserName = Nothing
				Else
					.UserName = txt
				End If

				'Password property
				If EngineBase.ClientFind("LS_MAL", "LOTUS_PASSWORD", txt) Then
					.Password = ""
				Else
					.Password = EngineBase.SecretDecode(txt)
				End If

				'ReplyAddress property
				If EngineBase.ClientFind("LS_MAL", "LOTUS_REPLY", txt) Then
					.ReplyAddress = ""
				Else
					.ReplyAddress = txt
				End If

				'TestPassed property
				If EngineBase.ClientFind("LS_MAL", "PassedTest", txt) Then
					.TestPassed = False
				Else
					If UCase(Left(Trim(txt), 1)) = "Y" Then
						.TestPassed = CheckAllData(oEMail)
					Else
						.TestPassed = False
					End If
				End If

			End If

			' When Start is 0 the client system data is read first so that Translation is loaded
			' before it is copied.
			If EngineBase.ec.Start = 0 Then
				EngineBase.ClientSystemDataRead()
				.MailLanguage = EngineBase.ec.Translation
			Else
				.MailLanguage = EngineBase.ec.Translation
			End If

		End With
	End Sub

	''' <summary>
	''' Returns True for a mail system with no case here, and for any that passes all of its checks.
	''' </summary>
	Private Function CheckAllData(ByRef oEMail As Object) As Boolean

		'Check the type of EMail transmission being used and
		'check for the presence of all the datfields needed (Only if the user wants to use this mail control for
		'sending mail.

		Const mscModName As String = "VelveviaEmailPopulator.CheckAllData"

		With oEMail
			Select Case CType(.MailSystem, LS_EMAIL_TYPE)
				Case LS_EMAIL_TYPE.IS_MAPI
					If Len(Trim(.ProfileName)) = 0 Then
						Return False
					End If
				Case LS_EMAIL_TYPE.IS_SMTP
					If Len(Trim(.ServerName)) = 0 Then
						Return False
					End If
					If Len(Trim(.UserName)) = 0 Then
						Return False
					End If
					If (.POPPortNumber = 0) Then
						Return False
					End If
					If (.SMTPPortNumber = 0) Then
						Return False
					End If
					If Len(Trim(.ReplyAddress)) = 0 Then
						Return False
					End If
				Case LS_EMAIL_TYPE.IS_VIM
					If Len(Trim(.UserName)) = 0 Then
						Return False
					End If
					If Len(Trim(.ServerName)) = 0 Then
						Return False
					End If
				Case LS_EMAIL_TYPE.IS_LOTUS
					'ServerName property
					If Len(Trim(.ServerName)) = 0 Then
						Return False
					End If
					'UserName property
					If Len(Trim(.UserName)) = 0 Then
						Return False
					End If
					'Password property
					If Len(Trim(.Password)) = 0 Then
						Return False
					End If
					'ReplyAddress property
					If Len(Trim(.ReplyAddress)) = 0 Then
						Return False
					End If
			End Select

		End With

		Return True
	End Function

	''' <summary>
	''' Only the keys of the current mail system are written; keys saved for another system stay as
	''' they were.
	''' </summary>
	Public Sub Update(ByVal oEMail As Object)
		'Populate this record WITH DATA

		Const mscModName As String = "VelveviaEmailPopulator.Update"

		With oEMail

			'Determine the mail system to use
			Select Case CType(.MailSystem, LS_EMAIL_TYPE)
				Case LS_EMAIL_TYPE.IS_MAPI

					EngineBase.ClientSetData("LS_MAL", "MailClient", "MAPI")

				Case LS_EMAIL_TYPE.IS_SMTP

					EngineBase.ClientSetData("LS_MAL", "MailClient", "SMTP")

				Case LS_EMAIL_TYPE.IS_VIM

					EngineBase.ClientSetData("LS_MAL", "MailClient", "VIM")

				Case LS_EMAIL_TYPE.IS_LOTUS

					EngineBase.ClientSetData("LS_MAL", "MailClient", "LOTUS")

			End Select

			If .MailSystem = LS_EMAIL_TYPE.IS_MAPI Then

				'MAPI settings
				'ProfileName property
				EngineBase.ClientSetData("LS_MAL", "ProfileName", .ProfileName)

				'TimeOut property
				EngineBase.ClientSetData("LS_MAL", "Timeout", .TimeOut)

			End If

			If .MailSystem = LS_EMAIL_TYPE.IS_SMTP Then

				'SMTP settings
				'ServerName property
				EngineBase.ClientSetData("LS_MAL", "SMTPServer", .ServerName)

				'SMTPPortNumber property
				EngineBase.ClientSetData("LS_MAL", "SMTPPort", .SMTPPortNumber)

				'POPPortNumber property
				EngineBase.ClientSetData("LS_MAL", "POPPort", .POPPortNumber)

				'TimeOut property
				EngineBase.ClientSetData("LS_MAL", "Timeout", .TimeOut)

				'UserName property
				EngineBase.ClientSetData("LS_MAL", "MAIL_USERNAME", .UserName)

				'Password property
				EngineBase.ClientSetData("LS_MAL", "MAIL_PASSWORD", EngineBase.SecretCode(.Password))

				'ReplyAddress property
				EngineBase.ClientSetData("LS_MAL", "MAIL_REPLY", .ReplyAddress)

			End If

			If .MailSystem = LS_EMAIL_TYPE.IS_LOTUS Then

				'ServerName property
				EngineBase.ClientSetData("LS_MAL", "LOTUS_SERVER", .ServerName)

				'UserName property
				EngineBase.ClientSetData("LS_MAL", "LOTUS_FILE", .UserName)

				'Password property
				EngineBase.ClientSetData("LS_MAL", "LOTUS_PASSWORD", EngineBase.SecretCode(.Password))

				'ReplyAddress property
				EngineBase.ClientSetData("LS_MAL", "LOTUS_REPLY", .ReplyAddress)

			End If

			' Stored as Yes or No, which Populate reads by the first letter.
			EngineBase.ClientSetData("LS_MAL", "PassedTest", EngineBase.xif(.TestPassed, "Yes", "No"))

		End With
	End Sub

End Class
