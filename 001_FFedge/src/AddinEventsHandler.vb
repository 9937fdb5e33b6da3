' Hooks a Solid Edge add-in into the host's command events and carries out the add-in's menu
' commands on the active document. The constructor registers this object as the event sink through
' a COM connection point, and Dispose removes it with the same cookie, so the two calls pair up.
' The host calls OnCommandUpdateUI to enable, check and relabel each menu entry, and OnCommand
' when an entry is chosen. OnCommand dispatches by command number to private handlers. Those
' handlers wrap the document in FFDocument, show a dialog, change file and status fields, save
' through the host and write the record with Data.SaveDocToDB.
Imports SolidEdgeFramework
Imports FastFinderCommons

Public Class AddinEventsHandler
	Implements IDisposable
	Implements SolidEdgeFramework.ISEAddInEvents

	''' <summary>
	''' Found in the constructor; it stays Nothing if the lookup failed, and Dispose then does
	''' nothing.
	''' </summary>
	Private connectionPoint As System.Runtime.InteropServices.ComTypes.IConnectionPoint
	''' <summary>
	''' Cookie returned by Advise; Dispose passes it back to Unadvise to end the subscription.
	''' </summary>
	Private Intcookie As Integer

	''' <summary>
	''' Because of On Error Resume Next, a failed cast or lookup does not throw; connectionPoint
	''' then stays Nothing and the add-in receives no command events.
	''' </summary>
	Friend Sub New(ByVal AddInInstance As SolidEdgeFramework.AddIn)
		Dim icpc As System.Runtime.InteropServices.ComTypes.IConnectionPointContainer
		Dim riid As System.Guid
		''''''''''''''''''''''''''''''''''''''''''''''''''
		' Setup connection point to listen for command events.
		''''''''''''''''''''''''''''''''''''''''''''''''''
		On Error Resume Next

		' Get a reference to the connection point container.
		icpc = CType(AddInInstance, System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)

		' Create the interface ID object.
		riid = New System.Guid("0F539244-4816-11D2-B5AC-080036E8B802")

		' Locate the connection point.
		icpc.FindConnectionPoint(riid, connectionPoint)

		' After Advise, the host calls OnCommand and OnCommandUpdateUI on this object until
		' Unadvise is called.
		If Not (connectionPoint Is Nothing) Then
			'Set the event sink.
			connectionPoint.Advise(Me, Intcookie)
		End If
	End Sub

	''' <summary>
	''' Errors from Unadvise are swallowed by On Error Resume Next, so a repeated or late Dispose
	''' does not throw.
	''' </summary>
	Public Sub Dispose() Implements System.IDisposable.Dispose
		''''''''''''''''''''''''''''''''''''''''''''''''''
		' Clean up the connection point.
		''''''''''''''''''''''''''''''''''''''''''''''''''
		On Error Resume Next
		If Not (connectionPoint Is Nothing) Then
			connectionPoint.Unadvise(Intcookie)
		End If
	End Sub

	''' <summary>
	''' Runs the menu command numbered CommandID against the host's active document; a number
	''' without a case does nothing. Most cases first call Data.IsDataAvailable(True); Freigabe (8),
	''' Massstab (4), Pruefung (7), Replace (9) and Help (11) do not, and Revision (6) checks inside
	''' onRevision. Any exception from a handler ends in the Catch below as a critical message box
	''' instead of reaching the host.
	''' </summary>
	Public Sub OnCommand(ByVal CommandID As Integer) Implements SolidEdgeFramework.ISEAddInEvents.OnCommand
		Try
			Dim doc As SolidEdgeFramework.SolidEdgeDocument
			Dim stat As Integer

			' If there is no usable active document, this cast or the Status read fails and the
			' Catch below reports it.
			doc = DirectCast(Data.seApp.ActiveDocument, SolidEdgeFramework.SolidEdgeDocument)
			stat = doc.Status

			Select Case CommandID

				Case 0 ' MetadatenEingabe
					If (Data.IsDataAvailable(True)) Then
						Dim f As New MetadatenForm(doc)
						f.ShowDialog()
					End If

				Case 1 'Im oder Export
					If (Data.IsDataAvailable(True)) Then
						Dim f As New ImportExportForm(doc)
						f.ShowDialog()
					End If

				' The record is written to the database first, then availability is asked again
				' before SchriftkopfForm opens.
				Case 3 'Schriftkopf
					If (Data.IsDataAvailable(True)) Then
						OninDB(doc)
					End If

					If (Data.IsDataAvailable(True)) Then
						Dim f As New SchriftkopfForm(doc)
						f.ShowDialog()
					End If
				Case 2 'Kategorisierung
					If (Data.IsDataAvailable(True)) Then
						onKategorisierung(doc)
					End If

				Case 8 ' Freigabe
					onFreigabe(doc)

				Case 6	' Neue Revision
					onRevision(doc)

				Case 5	' Speichern unter...
					If (Data.IsDataAvailable(True)) Then
						onSaveAsOrKopie(doc)
					End If

				Case 10 'Datenbank
					If (Data.IsDataAvailable(True)) Then
						OninDB(doc)
					End If

				Case 4	'Massstab
					Dim ffDoc As New FFDocument(doc)
					Dim s As String
					s = ffDoc.Massstab

				Case 7 'pruefung
					OnPruefung(doc)

				' Replacement runs only on writable documents; a read-only document gets no
				' reaction.
				Case 9 ' Replace
					If (Not doc.ReadOnly) Then
						OnReplaceLink(doc)
					End If

				Case 11 ' Help
					Dim fffrom As New FFDocument(doc)
					Dim grp As FastFinderCommons.Configuration.UserGroup
					Dim PrueferPerm As FastFinderCommons.Configuration.PrueferPermissions
					Dim AnwenderPerm As FastFinderCommons.Configuration.AnwenderPermissions
					' MayKat starts True and is narrowed, first by the group permission stored on
					' fffrom and then by document type.
					Dim MayKat As Boolean = True

					Dim ext As Integer
					Dim doctype As String = ""
					Dim katrights As String = ""
					Dim ismonitored As String = ""
					Dim usrgrp As String = ""

					'Ermitteln, ob der Benutzer kategorisieren darf.
					grp = CType(Data.Config.AsInteger(Configuration.ConfigItem.CurrentUserGroup), FastFinderCommons.Configuration.UserGroup)
					If (grp = Configuration.UserGroup.Master) Then
						fffrom.MayKat = True
					ElseIf (grp = Configuration.UserGroup.Pruefer) Then
						PrueferPerm = CType(Data.Config.AsObject(FastFinderCommons.Configuration.ConfigItem.PrueferPermissions), FastFinderCommons.Configuration.PrueferPermissions)
						fffrom.MayKat = PrueferPerm.MayKat
					ElseIf (grp = Configuration.UserGroup.Anwender) Then
						AnwenderPerm = CType(Data.Config.AsObject(FastFinderCommons.Configuration.ConfigItem.AnwenderPermissions), FastFinderCommons.Configuration.AnwenderPermissions)
						If (AnwenderPerm.MayKat = True) Then
							If (AnwenderPerm.MayKatAll) Then
								fffrom.MayKat = True
							ElseIf (AnwenderPerm.MayKat) Then
								If (fffrom.Autor = Environment.UserName) Then
									fffrom.MayKat = True
								End If
							End If

						End If
					End If

					If ((MayKat) AndAlso (fffrom.MayKat)) Then
						MayKat = True
					Else
						MayKat = False
					End If

					'Ermitteln, ob das Dokument ein passende Type hat
					Try
						ext = doc.Type
						If ((MayKat) AndAlso ext <> SolidEdgeFramework.DocumentTypeConstants.igUnknownDocument) Then
							MayKat = True
						Else
							MayKat = False
						End If
					Catch ex As Exception
						'D.h. weder Teil noch Baugruppe
					End Try

					'Ausgabe der verschiedenen Info&Statusvariablen zum Dialogboxinhalt
					If MayKat Then
						katrights = "darf Kategorisieren!"
					Else
						katrights = "darf nicht Kategorisieren!"
					End If

					'Unterscheidung, was ist das geöffnete Dokument
					If ext = SolidEdgeFramework.DocumentTypeConstants.igUnknownDocument Then
						doctype = "unbekanntes Dokument"
					Else
						doctype = "SE - Dokument"
					End If

					ismonitored = "wird vom Fastfinder nicht überwacht."
					' Both strings are lower-cased, so the prefix match ignores case; for example
					' a file under "N:\Daten" counts as monitored when NetworkDrive is "n:\".
					If fffrom.Filename.ToLower.StartsWith(Data.Config.AsString(Configuration.ConfigItem.NetworkDrive).ToLower) Then
						ismonitored = "wird vom Fastfinder überwacht."
					End If

					usrgrp = Configuration.UserGroupDescription(grp)

					MsgBox("FFedge" & Environment.NewLine _
					& "Version: 4.21.2.572" & Environment.NewLine _
					& "CommonsVersion: " & Data.Config.FFCVersion & Environment.NewLine _
					& "Benutzergruppe: " & usrgrp & Environment.NewLine _
					& "Berechtigung zum Kategorisieren: " & katrights & Environment.NewLine _
					& "Dokumenttyp: " & doctype & Environment.NewLine _
					& "Das Dokument " & ismonitored & Environment.NewLine _
					, MsgBoxStyle.Information, "Über FFedge")
			End Select

		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Critical, "Menü FFedge")
		Finally
			' After every command except Replace (9), forcing a collection and waiting for
			' finalizers lets the runtime release the COM wrappers for the documents, forms and
			' links the command created.
			If (CommandID <> 9) Then
				GC.Collect()
				GC.WaitForPendingFinalizers()
			End If
		End Try
	End Sub

	''' <summary>
	''' Empty: help requests for the add-in's commands get no handling.
	''' </summary>
	Public Sub OnCommandHelp(ByVal hFrameWnd As Integer, ByVal HelpCommandID As Integer, ByVal CommandID As Integer) Implements SolidEdgeFramework.ISEAddInEvents.OnCommandHelp
	End Sub

	''' <summary>
	''' Called by the host to refresh each menu entry. DataAvailable starts from
	''' Data.IsDataAvailable(False), whereas OnCommand passes True, and each case narrows it by user
	''' group, document type and status. Commands without a case (1, 10) keep the plain
	''' availability.
	''' </summary>
	Public Sub OnCommandUpdateUI(ByVal CommandID As Integer, _
								  ByRef CommandFlags As Integer, ByRef MenuItemText As String, ByRef BitmapID As Integer) _
		   Implements SolidEdgeFramework.ISEAddInEvents.OnCommandUpdateUI

		' Bit values for CommandFlags; the method ORs bit 4 in for some commands and sets or
		' clears bit 1 at the end, leaving other bits as the host passed them.
		Const seCommandStateDisable = 1	  ' Command disabled.
		Const seCommandStateChecked As Integer = 4

		Dim Menu_Enabled As Integer = seCommandStateDisable
		Dim DataAvailable As Boolean
		Dim Menu_Checked As Integer = seCommandStateChecked

		DataAvailable = Data.IsDataAvailable(False)
		Dim doc As SolidEdgeFramework.SolidEdgeDocument
		' The active document and its FFDocument wrapper are built on every refresh, for every
		' command ID, before the Select.
		doc = DirectCast(Data.seApp.ActiveDocument, SolidEdgeFramework.SolidEdgeDocument)
		Dim ffDoc As FFDocument
		ffDoc = New FFDocument(doc)

		'Load Usergroup setting
		Dim grp As FastFinderCommons.Configuration.UserGroup
		grp = CType(Data.Config.AsInteger(Configuration.ConfigItem.CurrentUserGroup), FastFinderCommons.Configuration.UserGroup)

		Select Case CommandID
			Case 0 ' Metadateneingabe
				' grp compares as a number here: group values of 1 and up pass, lower values
				' disable the entry.
				If ((DataAvailable) AndAlso (grp >= 1)) Then
					DataAvailable = True
				Else
					DataAvailable = False
				End If

			' Both need an open drawing. Any other type, or a failure reading Type, disables them,
			' and then the group check applies as for command 0.
			Case 3, 4 ' Schriftkopf, Massstab
				Try
					Dim type As Integer
					type = doc.Type
					If ((DataAvailable) AndAlso (type = SolidEdgeFramework.DocumentTypeConstants.igDraftDocument)) Then
						DataAvailable = True
					Else
						DataAvailable = False
					End If
				Catch ex As Exception
					DataAvailable = False
				End Try

				If ((DataAvailable) AndAlso (grp >= 1)) Then
					DataAvailable = True
				Else
					DataAvailable = False
				End If

			Case 2 'Kategorisieren
				'Ermitteln, ob der Benutzer kategorisieren darf.
				Dim PrueferPerm As FastFinderCommons.Configuration.PrueferPermissions
				Dim AnwenderPerm As FastFinderCommons.Configuration.AnwenderPermissions
				' Keep this rule in step with the same rule in OnCommand case 11, which reports
				' its result in the About box.
				If (grp = Configuration.UserGroup.Master) Then
					ffDoc.MayKat = True
				ElseIf (grp = Configuration.UserGroup.Pruefer) Then
					PrueferPerm = CType(Data.Config.AsObject(FastFinderCommons.Configuration.ConfigItem.PrueferPermissions), FastFinderCommons.Configuration.PrueferPermissions)
					ffDoc.MayKat = PrueferPerm.MayKat
				ElseIf (grp = Configuration.UserGroup.Anwender) Then
					AnwenderPerm = CType(Data.Config.AsObject(FastFinderCommons.Configuration.ConfigItem.AnwenderPermissions), FastFinderCommons.Configuration.AnwenderPermissions)
					If (AnwenderPerm.MayKat = True) Then
						If (AnwenderPerm.MayKatAll) Then
							ffDoc.MayKat = True
						ElseIf (AnwenderPerm.MayKat) Then
							If (ffDoc.Autor = Environment.UserName) Then
								ffDoc.MayKat = True
							End If
						End If

					End If
				End If

				If ((DataAvailable) AndAlso (ffDoc.MayKat)) Then
					DataAvailable = True
				Else
					DataAvailable = False
				End If

				' A failure reading Type leaves DataAvailable as the permission check set it.
				Try
					Dim ext As Integer
					' Determine if is a SolidEdge application
					ext = doc.Type
					If ((DataAvailable) AndAlso ext <> SolidEdgeFramework.DocumentTypeConstants.igUnknownDocument) Then
						DataAvailable = True
					Else
						DataAvailable = False
					End If
				Catch ex As Exception
					'D.h. weder Teil noch Baugruppe
				End Try

			' Uses the same FullName <> Name test that onSaveAsOrKopie stores in isSaveAs, so the
			' label matches the branch that will run.
			Case 5 ' Save or Copy as ...
				If (doc.FullName <> doc.Name) Then
					MenuItemText = "Kopie speichern unter..."
				Else
					MenuItemText = "Speichern unter..."
				End If
				' Bit 4 is ORed in whatever the availability turns out to be.
				CommandFlags = CommandFlags Or Menu_Checked

				If ((DataAvailable) AndAlso (grp >= 1)) Then
					DataAvailable = True
				Else
					DataAvailable = False
				End If

			Case 6 ' New Revision
				' Requires group 1 or higher and a non-empty DokuBez.
				If ((DataAvailable) AndAlso (grp >= 1) AndAlso (ffDoc.DokuBez <> "")) Then
					DataAvailable = True
				Else
					DataAvailable = False
				End If
				'Einschränkung: Nur Freigegebene Dokumente revisionieren
				If (DataAvailable) Then
					Dim onlyReleasedDocs As Boolean
					onlyReleasedDocs = Data.Config.AsBoolean(Configuration.ConfigItem.OnlyReleasedDocs)
					' With OnlyReleasedDocs set, a document whose FFDocument.Status is below
					' Freigegeben is disabled; without it, any status passes.
					If onlyReleasedDocs Then
						If (ffDoc.Status < Configuration.DocStatus.Freigegeben) Then
							DataAvailable = False
						End If
					End If
				End If

			Case 7 ' Pruefung
				' Status 2 offers further review or ending it and needs group 2 or higher.
				' Statuses 0 and 1 offer starting a review with group 1. Any other status shows
				' the start label but stays disabled. Compare with the statuses OnPruefung accepts
				' when changing either side.
				Select Case ffDoc.Status
					Case 2
						MenuItemText = "Zur weiteren Prüfung geben oder Prüfung beenden"
						If ((DataAvailable) AndAlso (grp >= 2)) Then
							DataAvailable = True
						Else
							DataAvailable = False
						End If

					Case 0, 1
						MenuItemText = "Zur Prüfung geben an..."
						If ((DataAvailable) AndAlso (grp >= 1)) Then
							DataAvailable = True
						Else
							DataAvailable = False
						End If

					Case Else
						MenuItemText = "Zur Prüfung geben an..."
						DataAvailable = False
				End Select
				CommandFlags = CommandFlags Or Menu_Checked

			Case 8 ' Freigabe
				' Uses the Solid Edge document's own Status rather than ffDoc.Status: values up to
				' 2 pass, and then group 2 or higher is needed.
				If ((DataAvailable) AndAlso (doc.Status <= 2)) Then
					DataAvailable = True
				Else
					DataAvailable = False
				End If
				If ((DataAvailable) AndAlso (grp >= 2)) Then
					DataAvailable = True
				Else
					DataAvailable = False
				End If

			Case 9 'Replace
				If ((DataAvailable) AndAlso (grp >= 1)) Then
					DataAvailable = True
				Else
					DataAvailable = False
				End If
				'ActiveDocument: NOT Freigegeben
				If ((DataAvailable) AndAlso (doc.Status < 2)) Then
					DataAvailable = True
				Else
					DataAvailable = False
				End If

				Try
					Dim ext As Integer
					' Determine if is a SolidEdge application
					ext = doc.Type
					' The label follows the document type. Types other than assembly and draft are
					' disabled, matching OnReplaceLink, which throws for them.
					Select Case ext
						Case SolidEdgeFramework.DocumentTypeConstants.igAssemblyDocument, SolidEdgeFramework.DocumentTypeConstants.igSyncAssemblyDocument
							MenuItemText = "Verwendete Teile austauschen..."
							CommandFlags = CommandFlags Or Menu_Checked
						Case SolidEdgeFramework.DocumentTypeConstants.igDraftDocument
							MenuItemText = "Verwendete Modelle austauschen..."
							CommandFlags = CommandFlags Or Menu_Checked
						Case Else
							MenuItemText = "Verwendete Teile/Modelle austauschen..."
							CommandFlags = CommandFlags Or Menu_Checked
							DataAvailable = False
					End Select
				Catch ex As Exception
					'mind. Part assumed
				End Try

			Case 11 'Help
				DataAvailable = True
		End Select

		' Enable menu item regarding the phase state
		If (DataAvailable) Then
			' DataAvailable True sets bit 1 of CommandFlags and False clears it; the other bits
			' stay as passed in.
			CommandFlags = CommandFlags Or Menu_Enabled
		Else
			CommandFlags = CommandFlags And Not Menu_Enabled
		End If

	End Sub

	''' <summary>
	''' Picks the category table that matches the document type via
	''' Data.GetKatTypeFromDocumentTypeConstants; the form receives both the table and the
	''' FFDocument before ShowDialog.
	''' </summary>
	Private Sub onKategorisierung(ByVal theDocument As SolidEdgeFramework.SolidEdgeDocument)
		Dim doc As New FFDocument(theDocument)
		Dim form1 As New KategorisierungForm

		Select Case Data.GetKatTypeFromDocumentTypeConstants(doc.SEDocument.Type)
			Case Configuration.KatType.Assembly
				form1.KatTable = Data.KatAssemb
			Case Configuration.KatType.Part
				form1.KatTable = Data.KatPart
			Case Configuration.KatType.Draft
				form1.KatTable = Data.KatDraft

			' Unsupported types get an information message and no form.
			Case Else
				' Tabelle unbekannt, nicht behandeln!
				MsgBox("Dokumente diesen Typs werden nicht kategorisiert.", MsgBoxStyle.Information)
				Exit Sub
		End Select
		form1.Document = doc
		form1.ShowDialog()
	End Sub

	''' <summary>
	''' Creates a new revision file from the active document. It offers to save pending changes and
	''' asks NewRevisionForm for the target, then saves the document under that name and updates the
	''' revision fields. Finally it writes the database record and moves the open-file marker from
	''' the old path to the new one. Nothing happens unless Data.IsDataAvailable(True) holds.
	''' </summary>
	Private Sub onRevision(ByVal theDocument As SolidEdgeFramework.SolidEdgeDocument)
		Dim doc As New FFDocument(theDocument)

		If (Data.IsDataAvailable(True)) Then
			' The prompt appears only for a modified, writable document that has a file (FullName
			' differs from Name). Yes saves both the file and the database record, No continues so
			' the unsaved changes go into the new revision, and Cancel aborts.
			If ((theDocument.Dirty) AndAlso (Not theDocument.ReadOnly) AndAlso (theDocument.FullName <> theDocument.Name)) Then
				Select Case MsgBox(String.Format("Möchten Sie die Änderungen in {0} speichern?{1}Hinweis:{1} 1. Sie sollten auf jeden Fall speichern, wenn Sie den Dokumentnamen geändert haben.{1} 2. Auch wenn Sie das momentane Dokument nicht speichern, werden alle Änderungen in die neue Revision übernommen.",
					theDocument.FullName, Environment.NewLine, Environment.NewLine), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Änderungen speichern?")
					Case MsgBoxResult.Yes
						theDocument.Save()
						Try
							Dim sgId As Guid
							sgId = Data.SaveDocToDB(Data.Connection, doc, False)
						Catch ex As Exception
							MsgBox("Fehler beim Speichern in Datenbank" & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, "Speichern in Datenbank")
						End Try
					Case MsgBoxResult.Cancel
						Exit Sub
				End Select
			End If

			Dim form1 As New NewRevisionForm
			form1.Connection = Data.Connection
			form1.Original = doc
			If (form1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
				Try
					' Get panth of relevant file.
					Dim theFilename As String
					' The old path is captured before SaveAs because the read-only restore and
					' RemoveFileIsOpen need it afterwards.
					theFilename = doc.Filename
					' Save if status is release, because we will mark it RO.
					Dim wasReadOnly As Boolean = False
					' wasReadOnly means the DLM status is Freigegeben or later; such a file is set
					' read-only again at the end.
					If (doc.DLMStatus >= Configuration.DocStatus.Freigegeben) Then
						wasReadOnly = True
					End If

					Dim doctyp As DocumentTypeConstants
					Try
						doctyp = theDocument.Type
						' Sync sheet metal documents are saved through the application's
						' ActiveDocument instead of the passed object, as the Save case below
						' explains.
						If (doctyp = DocumentTypeConstants.igSyncSheetMetalDocument) Then
							Data.seApp.ActiveDocument.SaveAs(form1.Filename)
						Else
							theDocument.SaveAs(form1.Filename)
						End If
					Catch ex As Exception
						' If SaveAs fails for a released document, the document is closed unsaved,
						' the old file's read-only flag is cleared and the user is asked to
						' reopen. For other documents the error is rethrown to OnCommand.
						If (wasReadOnly) Then
							theDocument.Close(False) ' Keine Änderungen machen, da Lesevorgang abgebrochen
							System.IO.File.SetAttributes(theFilename, System.IO.File.GetAttributes(theFilename) And Not System.IO.FileAttributes.ReadOnly)
							MsgBox("Bitte das Modell noch einmal öffnen!", MsgBoxStyle.Information, "Revisionierung")
							Exit Sub
						Else
							Throw ex
						End If
					End Try

					doc.RevBez = form1.Revision
					doc.UpdateForNewRevision()
					doc.RevText = form1.RevText

					Select Case theDocument.Type
						Case SolidEdgeFramework.DocumentTypeConstants.igDraftDocument
							Dim d As SolidEdgeDraft.DraftDocument
							d = DirectCast(theDocument, SolidEdgeDraft.DraftDocument)
							' Linked model files are made writable before the drawing is saved;
							' failures are ignored per link, so one locked file does not stop the
							' save.
							For Each link As SolidEdgeDraft.ModelLink In d.ModelLinks
								Try
									System.IO.File.SetAttributes(link.FileName, System.IO.File.GetAttributes(link.FileName) And Not System.IO.FileAttributes.ReadOnly)
								Catch ex As Exception
									'Nur Fehler ignorieren
								End Try

							Next link
							d.Save()
						Case SolidEdgeFramework.DocumentTypeConstants.igSyncSheetMetalDocument
							''Reason: Due to SE wrong implementation Document.Save fails in some cirumstances
							Data.seApp.ActiveDocument.Save()
						Case Else
							theDocument.Save()
					End Select

					' MarkAsInWork sets the Solid Edge status and saves again, so the database
					' write below sees the new status.
					If (form1.MarkAsInWork) Then
						theDocument.Status = SolidEdgeFramework.DocumentStatus.igStatusInWork
						theDocument.Save()
					End If

					Try
						Dim sgId As Guid
						' A fresh FFDocument is built so the record reflects the document after
						' SaveAs and any status change.
						sgId = Data.SaveDocToDB(Data.Connection, New FFDocument(theDocument), False)
					Catch ex As Exception
						MsgBox("Fehler beim Speichern in Datenbank" & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, "Speichern in Datenbank")
					End Try

					If (wasReadOnly) Then
						' The flag is restored only if the file is no longer read-only; a failure
						' to set it is ignored.
						If ((System.IO.File.GetAttributes(theFilename) And IO.FileAttributes.ReadOnly) = 0) Then
							Try
								System.IO.File.SetAttributes(theFilename, System.IO.File.GetAttributes(theFilename) Or IO.FileAttributes.ReadOnly)
							Catch ex As Exception
								' undo attributes, ignore error
							End Try
						End If
					End If

					' Open-file bookkeeping: the old path is released and the new revision's path
					' is registered.
					Data.RemoveFileIsOpen(theFilename)
					Data.SetFileIsOpen(form1.Filename)

				Catch ex As Exception
					Throw ex
				End Try
			End If
		End If
	End Sub

	''' <summary>
	''' Saves the active document under a name chosen in CopyFilenameForm. isSaveAs picks the mode:
	''' with it, SaveAs runs first, then the copy fields are updated and saved again, and the old
	''' path is released. Without it, the fields are updated first, then SaveAs runs, and the old
	''' path stays registered. The database record is written twice: once before any file operation
	''' with nextFileName set, and once afterwards from a fresh FFDocument.
	''' </summary>
	Private Sub onSaveAsOrKopie(ByVal theDocument As SolidEdgeFramework.SolidEdgeDocument)
		Dim isSaveAs As Boolean = (theDocument.FullName <> theDocument.Name)
		Dim doc As New FFDocument(theDocument)

		' The prompt appears only for an existing, writable, modified file. Cancel aborts; No
		' carries the unsaved changes into the copy.
		If ((isSaveAs) AndAlso (Not theDocument.ReadOnly) AndAlso (theDocument.Dirty)) Then
			Select Case MsgBox(String.Format("Möchten Sie die Änderungen in {0} speichern?{1}Hinweis: Auch wenn Sie das momentane Dokument nicht speichern, werden alle Änderungen in die Kopie übernommen.",
					theDocument.FullName, Environment.NewLine), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Änderungen speichern?")
				Case MsgBoxResult.Yes
					theDocument.Save()
				Case MsgBoxResult.Cancel
					Exit Sub
			End Select
		End If

		Dim form As New CopyFilenameForm
		form.Connection = Data.Connection
		form.Original = doc
		If (form.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
			Try
				' The first database write carries the target name in nextFileName; if it fails,
				' the failure is reported but the file save still runs.
				Dim ffDoc As New FFDocument(theDocument)
				ffDoc.nextFileName = form.Filename
				Dim newId As Guid
				newId = Data.SaveDocToDB(Data.Connection, ffDoc, False)
			Catch ex As Exception
				MsgBox("Fehler beim Speichern in Datenbank" & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, "Speichern in Datenbank")
			End Try
			Try
				Dim oldFilename As String = doc.Filename	' Needed to tell DB which file is open no more.

				If (isSaveAs) Then
					Dim doctyp As DocumentTypeConstants
					doctyp = theDocument.Type
					If (doctyp = DocumentTypeConstants.igSyncSheetMetalDocument) Then
						Data.seApp.ActiveDocument.SaveAs(form.Filename)
					Else
						theDocument.SaveAs(form.Filename)
					End If

					' On this path the copy-related fields are updated after SaveAs and stored
					' with a second save into the new file.
					doc.UpdateForCopy(True)
					Select Case theDocument.Type
						Case SolidEdgeFramework.DocumentTypeConstants.igDraftDocument
							Dim d As SolidEdgeDraft.DraftDocument
							d = DirectCast(theDocument, SolidEdgeDraft.DraftDocument)
							For Each link As SolidEdgeDraft.ModelLink In d.ModelLinks
								Try
									System.IO.File.SetAttributes(link.FileName, System.IO.File.GetAttributes(link.FileName) And Not System.IO.FileAttributes.ReadOnly)
								Catch ex As Exception
									'Nur Fehler ignorieren
								End Try
							Next link
							d.Save()

						Case SolidEdgeFramework.DocumentTypeConstants.igSyncSheetMetalDocument
							''Reason: Due to SE wrong implementation Document.Save fails in some cirumstances
							Data.seApp.ActiveDocument.Save()
						Case Else
							theDocument.Save()
					End Select
				Else
					' Changed assembly and Draft behaviour
					doc.UpdateForCopy(False)
					' The fields were changed just before, so SaveAs writes them straight into the
					' new file; no Draft link handling runs on this path.
					Select Case theDocument.Type
						Case SolidEdgeFramework.DocumentTypeConstants.igSyncSheetMetalDocument
							''Reason: Due to SE wrong implementation Document.Save fails in some cirumstances
							Data.seApp.ActiveDocument.SaveAs(form.Filename)
						Case Else
							theDocument.SaveAs(form.Filename)
					End Select
				End If
				' MarkAsInWork forces the in-work status and saves once more.
				If (form.MarkAsInWork) Then
					theDocument.Status = SolidEdgeFramework.DocumentStatus.igStatusInWork
					theDocument.Save()
				End If

				Try
					Dim sgId As Guid
					sgId = Data.SaveDocToDB(Data.Connection, New FFDocument(theDocument), False)
				Catch ex As Exception
					MsgBox("Fehler beim Speichern in Datenbank" & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, "Speichern in Datenbank")
				End Try

				' Only a save-as leaves the old path, so only then is it released; the new path is
				' registered in both modes.
				If (isSaveAs) Then
					Data.RemoveFileIsOpen(oldFilename)
				End If
				Data.SetFileIsOpen(form.Filename)

			Catch ex As Exception
				' Any file or status failure lands here and is reported with the target name; by
				' then the first database write may already have happened.
				MsgBox(form.Filename & ":" & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, "Menü FFedge : Save or Copy!")
			End Try
		End If
	End Sub

	''' <summary>
	''' Handles the review step. Only for statuses InWork, IPVerteilt and Geprueft does it ask
	''' PrueferForm for a reviewer; other statuses return silently. Status changes are made on the
	''' open document and are not written to the database here.
	''' </summary>
	Private Sub OnPruefung(ByVal theDocument As SolidEdgeFramework.SolidEdgeDocument)
		Dim doc As FFDocument
		doc = New FFDocument(theDocument)

		Select Case doc.Status
			Case Configuration.DocStatus.InWork, Configuration.DocStatus.IPVerteilt, Configuration.DocStatus.Geprueft
				Dim form As New PrueferForm
				' And evaluates both sides, so form.UserName is read even after Cancel; an empty
				' name counts as no choice.
				If ((form.ShowDialog() = System.Windows.Forms.DialogResult.OK) And (form.UserName <> "")) Then
					' This fixed entry from the form sends the document back: the DLM status is
					' cleared and the Solid Edge status is set to available. Any other name puts
					' the document in review and records that name and the current time as text.
					If (form.UserName = "an Bearbeiter zurückgeben") Then
						doc.DLMStatus = Configuration.DocStatus.Undefined
						doc.SEDocument.Status = SolidEdgeFramework.DocumentStatus.igStatusAvailable
					Else
						doc.DLMStatus = Configuration.DocStatus.Undefined
						doc.SEDocument.Status = SolidEdgeFramework.DocumentStatus.igStatusInReview
						doc.FreigegebenVon = form.UserName
						doc.FreigegebenAm = Now.ToString
					End If

					' An E_Mail dialog follows either choice and is built from the updated
					' document.
					Dim m As E_Mail
					m = New E_Mail(doc, "")
					m.ShowDialog()
				End If
		End Select

	End Sub

	''' <summary>
	''' Changes the release status through FreigabeForm and writes the record to the database when
	''' the chosen status differs from the current one.
	''' </summary>
	Private Sub onFreigabe(ByVal theDocument As SolidEdgeFramework.SolidEdgeDocument)
		Dim doc As New FFDocument(theDocument)
		Dim statusAlt As Integer

		' A document already released by DLM whose file exists and is read-only is refused.
		If (doc.StatusByDLM AndAlso doc.DLMStatus >= Configuration.DocStatus.Freigegeben) Then
			Dim theFilename As String
			theFilename = doc.Filename
			If ((System.IO.File.Exists(theFilename)) AndAlso
			  ((System.IO.File.GetAttributes(theFilename) And System.IO.FileAttributes.ReadOnly) > 0)) Then
				MsgBox("Diese Funktion steht für schreibgeschützte Dateien nicht zur Verfügung.")
				Exit Sub
			End If
		End If

		' With an empty DokuBez, Yes ends here so the user can run the metadata entry first; No
		' continues with the release.
		If (doc.DokuBez = "") Then
			Dim tmptext As String
			Dim tmpfirstline As String = "Für eine möglich spätere Revisionierung sollte ein {0} eingegeben sein!" & Environment.NewLine
			Dim tmpsecondline As String = "Wollen Sie den {0} jetzt eingeben?" & Environment.NewLine
			Dim tmpthirdline As String = "Dann starten Sie die Metadateneingabe nachdem Sie auf Ja geklickt haben!"
			tmptext = String.Format((tmpfirstline & tmpsecondline & tmpthirdline), Data.Config.AsString(Configuration.ConfigItem.DokumBez))
			If (MsgBox(tmptext, MsgBoxStyle.YesNo, "Freigabe") = MsgBoxResult.Yes) Then
				Exit Sub
			End If
		End If

		Dim form1 As New FreigabeForm
		' Kept to detect an unchanged choice: OK with the same status saves nothing.
		statusAlt = doc.Status

		form1.Status = doc.Status ' Set current status.
		If (form1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
			If (statusAlt <> form1.Status) Then
				' Choosing available clears the DLM status. Any other choice keeps the Solid Edge
				' status available and stores the choice only in DLMStatus.
				Select Case form1.Status
					Case SolidEdgeFramework.DocumentStatus.igStatusAvailable
						doc.DLMStatus = Configuration.DocStatus.Undefined
						doc.SEDocument.Status = SolidEdgeFramework.DocumentStatus.igStatusAvailable
					Case Else
						doc.SEDocument.Status = SolidEdgeFramework.DocumentStatus.igStatusAvailable
						doc.DLMStatus = form1.Status
				End Select

				Try
					Dim sgId As Guid
					sgId = Data.SaveDocToDB(Data.Connection, doc, False)
				Catch ex As Exception
					MsgBox("Fehler beim Speichern in Datenbank" + Environment.NewLine + ex.Message, MsgBoxStyle.Critical, "Speichern in Datenbank")
				End Try
			End If
		End If
	End Sub

	''' <summary>
	''' Lets the user swap assembly occurrences or drawing model links for other revisions of the
	''' same document. For each occurrence or link it collects the revisions that
	''' SelRevisionsForm.FindRevisions finds for the DokuBez and file extension, then shows them in
	''' SelRevisionsForm. On OK it replaces only the links the user selected.
	''' </summary>
	Private Sub OnReplaceLink(ByVal theDocument As SolidEdgeFramework.SolidEdgeDocument)
		Dim form As New SelRevisionsForm
		Dim docType As Integer
		Dim al As New ArrayList

		' The dialog starts in the folder of the path that FFDocument.DeleteMaster returns for the
		' document's FullName.
		form.InitialDirectory = System.IO.Path.GetDirectoryName(FFDocument.DeleteMaster(theDocument.FullName))
		docType = theDocument.Type

		Dim numOccurrences As Integer

		Select Case docType
			Case SolidEdgeFramework.DocumentTypeConstants.igAssemblyDocument, SolidEdgeFramework.DocumentTypeConstants.igSyncAssemblyDocument
				' Held as Object so that Occurrences is reached by late binding.
				Dim assy As Object = theDocument
				Dim fullName As String = theDocument.FullName
				' A "!" in FullName is taken as an assembly family member, and such a document is
				' refused.
				If (fullName.IndexOf("!") > -1) Then
					MsgBox("Kein Austausch bei Baugruppefamlilien automatisiert.", MsgBoxStyle.Information, "Schade :")
					Exit Sub
				End If
				Dim assyDoc As FFDocument
				Dim occIdx As Integer
				' The occurrence and model-link collections are 1-based, hence 1 To Count.
				For occIdx = 1 To assy.Occurrences.Count
					Dim occ As Object
					Dim occDoc As SolidEdgeFramework.SolidEdgeDocument
					Dim foundRevisions As SelRevisionControl.Revision()

					occ = assy.Occurrences.Item(occIdx)
					occDoc = CType(occ.OccurrenceDocument, SolidEdgeFramework.SolidEdgeDocument)
					assyDoc = New FFDocument(occDoc)
					foundRevisions = SelRevisionsForm.FindRevisions(assyDoc.DokuBez, System.IO.Path.GetExtension(assyDoc.Filename))
					' When no revisions are found, the current file becomes the only choice, so
					' every link offers at least one entry; for example, a DokuBez with no matches
					' gives one Revision built from RevBez and Filename.
					If (foundRevisions Is Nothing OrElse foundRevisions.Length = 0) Then
						foundRevisions = New SelRevisionControl.Revision() {New SelRevisionControl.Revision(assyDoc.RevBez, assyDoc.Filename)}
					End If
					' The Link keeps the occurrence object so the OK branch can replace it later.
					al.Add(New SelRevisionsForm.Link(assyDoc.Filename, assyDoc.DokuBez, foundRevisions, occ))
				Next occIdx

			Case SolidEdgeFramework.DocumentTypeConstants.igDraftDocument
				' A drawing must be saved before its model links are read and changed; No aborts.
				If (theDocument.Dirty) Then
					If (MsgBox("Zum Austausch eines Modells müssen Änderungen an der Zeichnung gespeichert werden. Änderungen jetzt speichern?",
							   MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Änderungen speichern?") = MsgBoxResult.No) Then
						Exit Sub
					Else
						theDocument.Save()
					End If
				End If
				Dim draft As SolidEdgeDraft.DraftDocument
				Dim link As SolidEdgeDraft.ModelLink
				Dim draftDoc As FFDocument
				Dim linkIdx As Integer

				draft = DirectCast(theDocument, SolidEdgeDraft.DraftDocument)
				numOccurrences = draft.ModelLinks.Count
				For linkIdx = 1 To draft.ModelLinks.Count
					Dim occDoc As SolidEdgeFramework.SolidEdgeDocument
					Dim foundRevisions As SelRevisionControl.Revision()
					link = draft.ModelLinks.Item(linkIdx)
					occDoc = DirectCast(link.ModelDocument, SolidEdgeFramework.SolidEdgeDocument)
					draftDoc = New FFDocument(occDoc)
					foundRevisions = SelRevisionsForm.FindRevisions(draftDoc.DokuBez, System.IO.Path.GetExtension(draftDoc.Filename))
					If (foundRevisions Is Nothing OrElse foundRevisions.Length = 0) Then
						foundRevisions = New SelRevisionControl.Revision() {New SelRevisionControl.Revision(draftDoc.RevBez, draftDoc.Filename)}
					End If
					al.Add(New SelRevisionsForm.Link(draftDoc.Filename, draftDoc.DokuBez, foundRevisions, link))
				Next linkIdx

			' Other types throw here; OnCommand catches the exception and shows its message.
			Case Else
				Throw New System.NotImplementedException(String.Format("AutoUpdate von Dokumenten des Typs {0} nicht implementiert.", theDocument.Type))
		End Select

		form.Links = DirectCast(al.ToArray(GetType(SelRevisionsForm.Link)), SelRevisionsForm.Link())
		If (form.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
			Select Case docType
				Case SolidEdgeFramework.DocumentTypeConstants.igAssemblyDocument, SolidEdgeFramework.DocumentTypeConstants.igSyncAssemblyDocument

					Dim occ As SolidEdgeAssembly.Occurrence

					' Each selected occurrence is pointed at the file chosen in its SelectedLink;
					' unselected ones stay unchanged.
					For Each link As SelRevisionsForm.Link In form.SelectedLinks
						occ = DirectCast(link.Occurrence, SolidEdgeAssembly.Occurrence)
						occ.Replace(link.SelectedLink, False)
					Next link

				Case SolidEdgeFramework.DocumentTypeConstants.igDraftDocument
					Dim link As SolidEdgeDraft.ModelLink
					For Each draftlink2 As SelRevisionsForm.Link In form.SelectedLinks
						link = DirectCast(draftlink2.Occurrence, SolidEdgeDraft.ModelLink)
						' ChangeSource retargets the link to the chosen file, and UpdateViews then
						' refreshes the drawing views from it.
						link.ChangeSource(draftlink2.SelectedLink)
						link.UpdateViews()
					Next draftlink2
			End Select
		End If
	End Sub

	''' <summary>
	''' Writes the document's record to the database. A failure is shown in a message box and not
	''' rethrown, so callers such as command 3 continue.
	''' </summary>
	Private Sub OninDB(ByVal theDocument As SolidEdgeFramework.SolidEdgeDocument)
		Try
			Data.SaveDocToDB(Data.Connection, New FFDocument(theDocument), False)
		Catch ex As Exception
			MsgBox("Fehler beim Speichern in Datenbank" & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, "Speichern in Datenbank")

		End Try
	End Sub

End Class
