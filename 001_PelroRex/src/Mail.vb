Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Text
Imports System.Text.RegularExpressions


Public Class Mail

	''' <summary>
	''' Methoden der Klasse Mail().
	''' </summary>
	Sub New()
	End Sub

	''' <summary>
	''' Die Funktion sendet Emails.
	''' </summary>
	''' <param name="server">Der SMTP www Adresse.</param>
	''' <param name="absender">Der Absender der Email.</param>
	''' <param name="empfaenger">Die Empfänger Adresse der Email.</param>
	''' <param name="betreff">Der Betreff der Email.</param>
	''' <param name="inhalt">Der Inhalt der Email.</param>
	''' <param name="anhang">Eine Liste Anhang dateien</param>
	''' <param name="ccAdresses">Einzelne Cc Emp</param>
	Public Sub SendMail(server As String, absender As String, empfaenger As String(), betreff As String, inhalt As String,
						anhang() As String,
						Optional ccAdresses As String() = Nothing, Optional bccAdresses As String() = Nothing, Optional visuals As System.Collections.Generic.List(Of String) = Nothing)
		Try
			Dim str As String = inhalt
			Try
				str = str.Replace(str.Substring(str.IndexOf("#-#")), "")
			Catch ex As Exception
			End Try

			' The body is empty, not Nothing: Mono's SmtpClient sends a lone alternate view of a
			' message without body as the body and drops its linked resources.
			Dim m As New MailMessage(absender, empfaenger(0), betreff, "")
			For Each item In empfaenger
				If m.To.Contains(New MailAddress(item)) = False Then
					m.To.Add(New MailAddress(item))
				End If
			Next

			'CC
			Try
				For Each item In ccAdresses
					m.CC.Add(New MailAddress(item))
				Next
			Catch ex As Exception
			End Try

			'BCC
			Try
				For Each item In bccAdresses
					m.Bcc.Add(New MailAddress(item))
				Next
			Catch ex As Exception
			End Try

			' Datei(en) anhängen
			If anhang IsNot Nothing Then
				For f As Integer = 0 To anhang.Count - 1
					Dim a As Attachment = New Attachment(anhang(f), MediaTypeNames.Application.Octet) 'Zusatzinfos (Datum) hinzufügen
					Dim disposition As ContentDisposition = a.ContentDisposition
					disposition.CreationDate = File.GetCreationTime(anhang(f))
					disposition.ModificationDate = File.GetLastWriteTime(anhang(f))
					disposition.ReadDate = File.GetLastAccessTime(anhang(f))

					' Attachment add
					m.Attachments.Add(a)

				Next
			End If


			Dim HTMLAlternate As System.Net.Mail.AlternateView = Net.Mail.AlternateView.CreateAlternateViewFromString(str, System.Text.Encoding.UTF8, "text/html")

			'Add the image
			If visuals IsNot Nothing Then
				For Each item In visuals
					Dim HTMLImage As New System.Net.Mail.LinkedResource(item)
					HTMLImage.ContentId = System.IO.Path.GetFileName(item)
					HTMLAlternate.LinkedResources.Add(HTMLImage)
				Next
			End If

			'Add HTML Alternate to Mail Message
			m.AlternateViews.Add(HTMLAlternate)

			Dim client As New SmtpClient(server)

			client.EnableSsl = My.Settings.ssl
			client.Credentials = New System.Net.NetworkCredential(My.Settings.SMTPUsername, My.Settings.SMTPPassword)

			Using client
				Using m
					client.Send(m)
				End Using
			End Using
		Catch ex As Exception
			log.Error(ex.Message, ex)
			Throw ex
		End Try
	End Sub

	''' <summary>
	''' Die Funktion ersetzt alle Mail Vorlage Textbausteine.
	''' </summary>
	''' <param name="MailVorlageText">Der aktuelle Mail Vorlage Text als String.</param>
	''' <param name="ID">Die Auftragsnummer oder Adressennummer.</param>
	''' <returns>Aktualisierten Mail Vorlage Text.</returns>
	Public Function ReplaceTextbausteine(ByVal MailVorlageText As String, ID As String) As String
		log.Debug("SUBEINSPRUNG ReplaceTextbausteine")
		Dim str As String = MailVorlageText
		Dim Textbausteine As MatchCollection = Regex.Matches(str, "___.*?___")

		If Textbausteine.Count > 0 Then

			Dim SQLTextbausteine As String = Nothing

			' SQL Abfrage formatieren
			For i As Integer = 0 To Textbausteine.Count - 1
				If i = Textbausteine.Count - 1 Then
					SQLTextbausteine &= Textbausteine(i).Value.Replace("___", "")
				Else
					SQLTextbausteine &= Textbausteine(i).Value.Replace("___", "") & ","
				End If
			Next

			' Nur numerische Nummern in die Abfrage übernehmen
			Dim idNummer As Long
			If Not Long.TryParse(ID, idNummer) Then
				log.Debug(String.Format("Ungültige Nummer: '{0}'.", ID))
				Return Nothing
			End If

			Dim daten As New DataTable

			Select Case Fehlerbehandlung.CommandLineArgs(2)
				Case "auftrag"
					Select Case My.Settings.db_art
						Case "MSSQL"
							daten = sql.SqlDt(String.Format("SELECT {2} FROM auftrag " &
															"LEFT OUTER JOIN Adressen on (adressen.adresse = auftrag.adresse1) " &
															"LEFT OUTER JOIN positionen ON (positionen.auftrag = auftrag.auftrag) " &
															"LEFT OUTER JOIN artikel ON (artikel.artikel = positionen.artikel) " &
															"LEFT JOIN Warengruppe ON (Warengruppe.Warengruppe = artikel.Warengruppe) " &
															"LEFT OUTER JOIN dokument ON (dokument.auftrag = auftrag.auftrag) " &
															"LEFT OUTER JOIN mandant on (mandant.mandant =auftrag.mandant) " &
															"WHERE auftrag.auftrag ={0};", idNummer, My.Settings.Mandant, SQLTextbausteine), My.Settings.db_Connectionstring, My.Settings.db_art)
						Case "MySQL"
							daten = sql.SqlDt(String.Format("SELECT {2} FROM auftrag " &
															"LEFT OUTER JOIN Adressen on (adressen.adresse = auftrag.adresse1) " &
															"LEFT OUTER JOIN positionen ON (positionen.auftrag = auftrag.auftrag) " &
															"LEFT OUTER JOIN artikel ON (artikel.artikel = positionen.artikel) " &
															"LEFT JOIN Warengruppe ON (Warengruppe.Warengruppe = artikel.Warengruppe) " &
															"LEFT OUTER JOIN dokument ON (dokument.auftrag = auftrag.auftrag) " &
															"LEFT OUTER JOIN mandant on (mandant.mandant =auftrag.mandant) " &
															"WHERE auftrag.auftrag ={0};", idNummer, My.Settings.Mandant, SQLTextbausteine), My.Settings.db_Connectionstring, My.Settings.db_art)
					End Select

				Case "adressen"
					Select Case My.Settings.db_art
						Case "MSSQL"
							daten = sql.SqlDt(String.Format("SELECT {2} FROM Adressen " &
															"LEFT OUTER JOIN ansprechpartner ON (ansprechpartner.Adresse = adressen.adresse) " &
															"LEFT OUTER JOIN mandant ON (mandant.mandant =adressen.mandant) " &
															"WHERE adressen.adresse ={0};", idNummer, My.Settings.Mandant, SQLTextbausteine), My.Settings.db_Connectionstring, My.Settings.db_art)
						Case "MySQL"
							daten = sql.SqlDt(String.Format("SELECT {2} FROM Adressen " &
															"LEFT OUTER JOIN ansprechpartner ON (ansprechpartner.Adresse = adressen.adresse) " &
															"LEFT OUTER JOIN mandant ON (mandant.mandant =adressen.mandant) " &
															"WHERE adressen.adresse ={0};", idNummer, My.Settings.Mandant, SQLTextbausteine), My.Settings.db_Connectionstring, My.Settings.db_art)
					End Select

			End Select

			If daten.Rows IsNot Nothing AndAlso daten.Rows.Count > 0 Then

				For i = 0 To Textbausteine.Count - 1
					Try
						Dim s As String = "[leer]"
						If Not IsDBNull(daten.Rows(0).Item(i)) Then
							s = daten.Rows(0).Item(i)
						End If

						str = str.Replace(Textbausteine(i).Value, Trim(s))
					Catch ex As Exception
					End Try
				Next

				Return str
			ElseIf daten.Rows IsNot Nothing AndAlso daten.Rows.Count = 0 Then

				'Ansprechpartner ist Null oder leer
				'keine Email senden
				Return Nothing
			Else
				Return str
			End If
		Else
			Return str
		End If

	End Function

	''' <summary>
	''' Die Funktion erkennt und ersetzt Anhangtextbausteine
	''' </summary>
	''' <param name="MailVorlageText">Der unbearbeitete Vorlagen Text.</param>
	''' <returns>Alle vorhanden Anhangstextbausteine.</returns>
	Public Shared Function ReplaceAnhangBausteine(ByRef MailVorlageText As String) As String()
		Try

			If MailVorlageText IsNot Nothing Then
				'Anhang für SmartEmail Mailing extrahieren
				Dim gefundeneAnhaenge As List(Of String)

				gefundeneAnhaenge = Split(MailVorlageText.Substring(MailVorlageText.IndexOf("#-#")), vbNewLine).ToList

				Dim gueltigeAnhaenge As New List(Of String)

				For i = 0 To gefundeneAnhaenge.Count - 1

					If Not gefundeneAnhaenge(i).Contains("#-#") Then

						'Anhang vorhanden?
						If File.Exists(gefundeneAnhaenge(i)) = True Then
							log.Debug(String.Format("Datei: '{0}' erfolgreich angehangen.", gefundeneAnhaenge(i)))
							gueltigeAnhaenge.Add(gefundeneAnhaenge(i))
						Else
							log.Debug(String.Format("Datei: '{0}' konnte nicht angehangen werden. Datei wurde nicht gefunden.", gefundeneAnhaenge(i)))
						End If
					End If
				Next

				Return gueltigeAnhaenge.ToArray
			End If
			Return Nothing
		Catch ex As Exception
			Return Nothing
		End Try

	End Function

End Class
