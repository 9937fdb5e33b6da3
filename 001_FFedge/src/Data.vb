' Stores Solid Edge document metadata in a SQL Server database and reads some of it back.
' SaveDocToDB is the main path. It checks that the file lies under the watched directory, then
' finds, replaces or updates the document's row in DLM_SldEdgeDoks using SQL built from a table
' spec. It then writes custom properties, model links and an optional preview under the same id.
' The shared Connection, Config and category tables are set up by IsDataAvailable, which the
' open-file methods call first; most methods open a closed connection and close it again only if
' they found it closed. Small functions map Solid Edge document types to extensions and category
' kinds.
Imports SolidEdgeConstants
Imports SolidEdgeFramework
Imports DocumentTypeConstants = SolidEdgeConstants.DocumentTypeConstants
Imports System.Data.SqlClient

Module Data
    ''' <summary>
    ''' Category tables copied from the database by IsDataAvailable; each one is Nothing when its
    ''' table could not be read.
    ''' </summary>
    Friend KatAssemb As DataTable
    Friend KatPart As DataTable
    Friend KatDraft As DataTable

    ''' <summary>
    ''' Running Solid Edge instance; AddSldEdgePreview searches its open documents.
    ''' </summary>
    Friend seApp As SolidEdgeFramework.Application
    Friend SEVersion As Integer

    '''Spezifikation + Methoden zum Zugriff auf die DLM-Schicht
    '''Dieses Feld wird vom Autocompleter benötigt.
    Friend ReadOnly DLM As New FastFinderCommons.DLM
    ''' <summary>
    ''' Loaded from the database by IsDataAvailable; SaveDocToDB and GetEbenen read the watched
    ''' directory and the preview flag from it.
    ''' </summary>
    Friend ReadOnly Config As New FastFinderCommons.Configuration.ConfigClass
    ''' <summary>
    ''' Stays Nothing until IsDataAvailable succeeds, and is reset to Nothing when that setup hits a
    ''' SqlException, so the next call tries again.
    ''' </summary>
    Friend Connection As SqlConnection = Nothing 'darüber wird auf die Datenbank zugegriffen
    Friend ProductName As String = "FastFinder"

    ''' <summary>
    ''' Wird in OnConnectionToEnvironment gesetzt, um Initialisierungen durchzuführen,
    ''' die an dieser Stelle möglich sind, in OnStartupComplete aber nicht mehr ausgeführt
    ''' werden sollen. 
    ''' </summary>
    Friend FirstOnConnectToEnvironment As Boolean = True

    ''' <summary>
    ''' Writes one document's metadata row, custom properties, model links and optional preview, and
    ''' returns the row's DokId. Without PreserveGuid an existing row is deleted and reinserted
    ''' under a new Guid; with PreserveGuid it is updated in place by filename and keeps its id.
    ''' Files outside the watched directory are skipped and the function returns without writing
    ''' anything.
    ''' </summary>
    Friend Function SaveDocToDB(ByVal Conn As SqlConnection, ByVal Doc As FFDocument, Optional PreserveGuid As Boolean = False) As Guid
        Debug.WriteLine($"saving {Doc.Filename}")
        ' An empty watched directory would let every path pass the prefix test below, so saving
        ' stops here with a warning instead.
        If Config.AsString(FastFinderCommons.Configuration.ConfigItem.UeberwachtesVerzeichnis) = "" Then
            MsgBox("Das zu überwachende Verzeichnis ist nicht definiert.", MsgBoxStyle.Exclamation, "Kein überwachtes Verzeichnis")
            Exit Function
        End If
        ' Case-insensitive prefix test: with watched directory C:\Daten, the file C:\daten\x\a.par
        ' is saved while D:\a.par is only logged.
        If Doc.Filename.ToLower.StartsWith(Config.AsString(FastFinderCommons.Configuration.ConfigItem.UeberwachtesVerzeichnis).ToLower) = False Then
            Debug.WriteLine($"{Doc.Filename} liegt außerhalb des zu überwachenden Verzeichnisses")
            Exit Function
        End If

        '*** Haupteintrag suchen oder neu erzeugen ***
        Dim ConnState = Conn.State
        ' The original state is remembered so the Finally block closes the connection only if it
        ' was closed on entry, leaving a caller's open connection alone.
        If ConnState <> ConnectionState.Open Then
            Conn.Open()
        End If
        ' Only the delete-and-reinsert path uses a transaction, so the old row is not lost if the
        ' insert fails; Nothing means the commands run without one.
        Dim Transaction As SqlTransaction = Nothing
        Try
            Dim Command As SqlCommand
            Dim IDCommand As New SqlCommand("SELECT DokId FROM DLM_SldEdgeDoks WHERE filename = @filename", Conn)
            IDCommand.Parameters.Add("@filename", SqlDbType.NVarChar).Value = Doc.Filename
            ' ExecuteScalar yields Nothing when no row has this filename, which selects the insert
            ' path below.
            Dim DokID = IDCommand.ExecuteScalar

            Command = New SqlCommand
            If DokID Is Nothing Then
                ' Create a new database entry for this document
                Command.CommandText = CreateInsertCommandText(FastFinderCommons.DLM.SldEdgeDoksSpec)
                ' A fresh id is made for the new row; every later insert in this method uses it.
                DokID = Guid.NewGuid()
            Else
                If Not PreserveGuid Then
                    'Delete an existing database entry for this document
                    Transaction = Conn.BeginTransaction()
                    ' The delete and the following insert share one transaction, so readers never
                    ' see the document missing after a commit, and a failed insert leaves the old
                    ' row in place.
                    Dim DeleteCommand As New SqlCommand("DELETE FROM DLM_SldEdgeDoks WHERE DokId = @DokId", Conn, Transaction)
                    DeleteCommand.Parameters.Add("@DokId", SqlDbType.UniqueIdentifier).Value = DokID
                    DeleteCommand.ExecuteNonQuery()
                    'and create a new one
                    Command.CommandText = CreateInsertCommandText(FastFinderCommons.DLM.SldEdgeDoksSpec)
                    ' The replaced row gets a new id, so the links and custom properties written
                    ' below hang off the new id, not the old one.
                    DokID = Guid.NewGuid()
                Else
                    'or update the existing database entry for this document
                    Command.CommandText = CreateUpdateCommandText(FastFinderCommons.DLM.SldEdgeDoksSpec) & " WHERE filename = @filename"
                End If
            End If
            ' Assigned after the branch because only the delete path created a transaction; on the
            ' other paths Transaction is Nothing.
            Command.Connection = Conn
            Command.Transaction = Transaction

            '.........................................................................
            Dim Ebenen As String() = GetEbenen(Doc)
            ' Parameter names must match the @Field names that CreateInsertCommandText or
            ' CreateUpdateCommandText produced from SldEdgeDoksSpec. Left cuts each text to a
            ' fixed length before sending; for example, a path is cut to 255 * 8 - 1 = 2039
            ' characters.
            With Command.Parameters
                ' On the update path this carries the id found above, so the row keeps it.
                .Add("@DokID", SqlDbType.UniqueIdentifier).Value = DokID
                .Add("@DokuBez", SqlDbType.NVarChar).Value = Left(Doc.DokuBez, 255)
                .Add("@RevBez", SqlDbType.NVarChar).Value = Left(Doc.RevBez, 10)
                .Add("@ArtikelNr", SqlDbType.NVarChar).Value = Left(Doc.ArtikelNr, 123)
                .Add("@Dateiname", SqlDbType.NVarChar).Value = Left(IO.Path.GetFileName(Doc.Filename), 255)
                .Add("@Typ", SqlDbType.NVarChar).Value = GetExtensionFromDocumentTypeConstants(Doc.SEDocument.Type)
                .Add("@filename", SqlDbType.NVarChar).Value = Left(Doc.Filename, 255 * 8 - 1)
                .Add("@Status", SqlDbType.Int).Value = Doc.Status
                ' @DLM_SE records where the status came from: DLM when StatusByDLM is set,
                ' otherwise SE.
                If Doc.StatusByDLM = True Then
                    .Add("@DLM_SE", SqlDbType.NVarChar).Value = "DLM"
                Else
                    .Add("@DLM_SE", SqlDbType.NVarChar).Value = "SE"
                End If
                .Add("@Erstellt", SqlDbType.DateTime).Value = Doc.ErstelltDatum
                .Add("@Autor", SqlDbType.NVarChar).Value = Left(Doc.Autor, 123)
                .Add("@Gespeichert", SqlDbType.DateTime).Value = Doc.Gespeichert
                .Add("@Bearbeiter", SqlDbType.NVarChar).Value = Doc.Bearbeiter
                .Add("@InArbeit", SqlDbType.NVarChar).Value = Left(Doc.InArbeitAm, 63) ' kann eigentlich kürzer sein, Metastand war: nvarchar(63)
                .Add("@InArbeit_von", SqlDbType.NVarChar).Value = Left(Doc.InArbeitVon, 123)
                .Add("@Revision", SqlDbType.NVarChar).Value = Left(Doc.RevisionAm, 63)
                .Add("@Revision_von", SqlDbType.NVarChar).Value = Left(Doc.RevisionVon, 123)
                .Add("@Revision_Text", SqlDbType.NVarChar).Value = Left(Doc.RevText, 255)
                .Add("@Freigegeben", SqlDbType.NVarChar).Value = Left(Doc.FreigegebenAm, 63)
                .Add("@Freigegeben_von", SqlDbType.NVarChar).Value = Left(Doc.FreigegebenVon, 123)

                ' Jetzt nur neu
                .Add("@EintragDB", SqlDbType.DateTime).Value = Now
                ' The entry time and the Windows user are written on every save, so they show the
                ' latest save rather than the first.
                .Add("@EintragDB_Von", SqlDbType.NVarChar).Value = Left(Environment.UserName, 123)

                .Add("@Projekt", SqlDbType.NVarChar).Value = Left(Doc.Projekt, 123)
                .Add("@Material", SqlDbType.NVarChar).Value = Left(Doc.Material, 123)
                .Add("@Gewicht", SqlDbType.Decimal).Value = Doc.Gewicht
                .Add("@Titel", SqlDbType.NVarChar).Value = Left(Doc.Titel, 123)
                .Add("@Thema", SqlDbType.NVarChar).Value = Left(Doc.Thema, 123)
                .Add("@Manager", SqlDbType.NVarChar).Value = Left(Doc.Manager, 123)
                .Add("@Firma", SqlDbType.NVarChar).Value = Left(Doc.Firma, 123)
                .Add("@Kategorie", SqlDbType.NVarChar).Value = Left(Doc.Kategorie, 123)
                .Add("@Stichwoerter", SqlDbType.NVarChar).Value = Left(Doc.Stichwörter, 511)
                .Add("@Kommentar", SqlDbType.NVarChar).Value = Left(Doc.Kommentar, 1200)
                .Add("@Vorlage", SqlDbType.NVarChar).Value = Left(Doc.Vorlage, 123)
                ' GetEbenen always returns five entries, so indexes 0 to 4 exist even when the
                ' file sits directly in the watched directory.
                .Add("@EbeneA", SqlDbType.NVarChar).Value = Left(Ebenen(0), 123)
                .Add("@EbeneB", SqlDbType.NVarChar).Value = Left(Ebenen(1), 123)
                .Add("@EbeneC", SqlDbType.NVarChar).Value = Left(Ebenen(2), 123)
                .Add("@EbeneD", SqlDbType.NVarChar).Value = Left(Ebenen(3), 123)
                .Add("@EbeneE", SqlDbType.NVarChar).Value = Left(Ebenen(4), 123)

                .Add("@Benennung1", SqlDbType.NVarChar).Value = Left(Doc.Benennung1, 123)
                .Add("@Benennung2", SqlDbType.NVarChar).Value = Left(Doc.Benennung2, 123)
                .Add("@Benennung3", SqlDbType.NVarChar).Value = Left(Doc.Benennung3, 123)

                .Add("@KategorieA", SqlDbType.NVarChar).Value = Left(Doc.KategorieA, 123)
                .Add("@KategorieB", SqlDbType.NVarChar).Value = Left(Doc.KategorieB, 123)
                .Add("@KategorieC", SqlDbType.NVarChar).Value = Left(Doc.KategorieC, 123)
                .Add("@KategorieD", SqlDbType.NVarChar).Value = Left(Doc.KategorieD, 123)
                .Add("@KategorieE", SqlDbType.NVarChar).Value = Left(Doc.KategorieE, 123)

                Dim KategorisiertText As String = Doc.KategorisiertAm
                ' An empty category date is stored as NULL; any other text is handed to the
                ' DateTime parameter as it is.
                If KategorisiertText = "" Then
                    .Add("@Kategorisiert", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    .Add("@Kategorisiert", SqlDbType.DateTime).Value = KategorisiertText
                End If

                .Add("@Kategorisiert_von", SqlDbType.NVarChar).Value = Left(Doc.KategorisiertVon, 123)

                ' Hauptwert values are parsed with the configured decimal culture, so parsing does
                ' not depend on the current thread culture.
                Dim DecimalCulture = FastFinderCommons.Configuration.GetDecimalCulture()

                ' Adds one decimal parameter per Hauptwert enum member, named after its column.
                ' Empty text becomes NULL; other text is parsed and scaled by 1000, so 12,5 under
                ' a comma-decimal culture is stored as 12500. Text that does not parse throws and
                ' aborts the save.
                For Each Hauptwert As FastFinderCommons.DLM.Hauptwert In System.Enum.GetValues(GetType(FastFinderCommons.DLM.Hauptwert))
                    Dim Value = Doc.GetHauptwert(Hauptwert, False)
                    If Value = "" Then
                        .Add("@" & FastFinderCommons.DLM.HauptwertColumn(Hauptwert), SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        .Add("@" & FastFinderCommons.DLM.HauptwertColumn(Hauptwert), SqlDbType.Decimal).Value =
                            Decimal.Parse(Value, DecimalCulture) * 1000
                    End If
                Next

                ' A second pass adds the matching description column for each Hauptwert, taken
                ' from its alias without conversion.
                For Each Hauptwert As FastFinderCommons.DLM.Hauptwert In System.Enum.GetValues(GetType(FastFinderCommons.DLM.Hauptwert))
                    .Add("@" & FastFinderCommons.DLM.HauptwertDescrColumn(Hauptwert), SqlDbType.NVarChar).Value = Doc.GetHauptwertAlias(Hauptwert)
                Next

                ' These columns receive DBNull on every save, whether the statement inserts or
                ' updates.
                .Add("@F_02_leer", DBNull.Value)
                .Add("@F_03_leer", DBNull.Value)
                .Add("@F_04_leer", DBNull.Value)
                .Add("@F_05_leer", DBNull.Value)
                .Add("@F_06_leer", DBNull.Value)
                .Add("@InArbeit_ReadOnly", DBNull.Value)
                .Add("@InArbeit_von_ReadOnly", DBNull.Value)
                .Add("@Freigegeben_ReadOnly", DBNull.Value)
                .Add("@Freigegeben_von_ReadOnly", DBNull.Value)
            End With

            ' Den Datensatz einfügen oder aktualisieren 
            Command.ExecuteNonQuery()
            ' The commit happens right after the main row is written; the custom properties, links
            ' and preview below run outside the transaction.
            If Transaction IsNot Nothing Then
                Transaction.Commit()
            End If

            ' *** Benutzerdefinierte Eigenschaften speichern ***
            If PreserveGuid Then
                ' On the update path the old custom-property rows still belong to this id, so they
                ' are cleared before being written again; on the other paths the id is new.
                Dim DeleteCommand As New SqlCommand("DELETE FROM DLM_SldEdgeDoksBenutzDef WHERE DokId = @DokId", Conn)
                DeleteCommand.Parameters.Add("@DokId", SqlDbType.UniqueIdentifier).Value = DokID
                DeleteCommand.ExecuteNonQuery()
            End If

            ' Each property is inserted on its own. A SqlException is logged and that property is
            ' skipped, so one bad value does not stop the rest; other exceptions still leave the
            ' method.
            For Each Prop In Doc.AllOtherCustom
                Try
                    Dim PropertyCommand As New SqlCommand(
                        "INSERT INTO DLM_SldEdgeDoksBenutzDef (DokID, DokTyp, Name, Wert, Typ) Values(@DokID, @DokTyp, @Name, @Wert, @Typ)",
                        Conn)
                    With PropertyCommand.Parameters
                        .Add("@DokID", SqlDbType.UniqueIdentifier).Value = DokID
                        .Add("@DokTyp", SqlDbType.NVarChar).Value = GetExtensionFromDocumentTypeConstants(Doc.SEDocument.Type)
                        .Add("@Name", SqlDbType.NVarChar).Value = Left(Prop.Name, 123)
                        ' A property without a value is stored as an empty string; other values
                        ' are turned into text and cut to 255 * 4 - 1 = 1019 characters.
                        If Prop.Value Is Nothing Then
                            .Add("@Wert", SqlDbType.NVarChar).Value = ""
                        Else
                            .Add("@Wert", SqlDbType.NVarChar).Value = Left(Prop.Value.ToString, 255 * 4 - 1)
                        End If
                        .Add("@Typ", SqlDbType.NVarChar).Value = Prop.Type
                    End With
                    PropertyCommand.ExecuteNonQuery()
                Catch ex As SqlException
                    Debug.WriteLine(ex.Message)
                End Try
            Next Prop

            ' Only assembly, draft and weldment extensions have references to record; parts and
            ' sheet metal skip this step.
            Select Case GetExtensionFromDocumentTypeConstants(Doc.SEDocument.Type)
                Case ".asm", ".dft", ".pwd"
                    InsertLinksInDB(Conn, Doc, DokID)
            End Select

            ' A preview failure is shown to the user but does not fail the save, so the returned
            ' id is still valid.
            If Config.AsBoolean(FastFinderCommons.Configuration.ConfigItem.UsePreview) = True Then
                Try
                    ' Vorschau erstellen und in die Datenbank schreiben
                    AddSldEdgePreview(Conn, Doc, DokID)
                Catch ex As Exception
                    'When 35 x A3 parts x 2 projects is opened,
                    'The TaskQueue in Solid Edge fails with message
                    '"Solid Edge - OutOfMemory: Der Speicher konnte nicht "read"t werden.
                    'Assert :	..\..\..\common\resourc.cxx  line : 532"
                    FastFinderCommons.Utils.ExceptionBox("", ex)
                End Try
            End If

            ' Reached after the record, properties and links were written; a caught preview error
            ' does not prevent it.
            DLM.SetRevision(Now)
            ' DokID is an Object holding either the found or the new Guid, so it is cast back
            ' here.
            SaveDocToDB = CType(DokID, Guid)
        Finally
            ' Disposing an uncommitted transaction rolls it back, which undoes the delete when the
            ' insert above threw.
            If Transaction IsNot Nothing Then
                Transaction.Dispose()
            End If
            ' Closes only a connection this call opened; one that was already open on entry stays
            ' open.
            If ConnState = ConnectionState.Closed Then
                Conn.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Creates a preview only when Doc.SEDocument is among the documents currently open in seApp,
    ''' compared by reference. The bytes are first loaded into a Bitmap that is disposed at once.
    ''' Data that is not a readable image throws there, before anything is stored, and SaveDocToDB
    ''' reports it.
    ''' </summary>
    Private Sub AddSldEdgePreview(ByVal Conn As SqlClient.SqlConnection, ByVal Doc As FFDocument, ByVal DokId As Guid)
        Dim IsOpen As Boolean = False
        ' Solid Edge collections are 1-based, so the loop runs from 1 to Count.
        Dim DocCount = seApp.Documents.Count
        For i = 1 To DocCount
            Dim d As SolidEdgeFramework.SolidEdgeDocument = seApp.Documents.Item(i)
            If d Is Doc.SEDocument Then
                IsOpen = True
            End If
        Next

        If IsOpen = True Then
            Dim PictureBytes As Byte()
            Try
                ' A failure to render the preview is only logged, and the method returns without
                ' storing anything.
                PictureBytes = FastFinderCommons.DLM.CreatePreview(Doc.SEDocument)
            Catch e As Exception
                Debug.WriteLine("Preview-Erstellung fehlgeschlagen: " & e.ToString())
                Exit Sub
            End Try

            Dim PictureStream As System.IO.Stream = New System.IO.MemoryStream(PictureBytes, False)
            Dim PicturePreview As Bitmap = New Bitmap(PictureStream)
            PicturePreview.Dispose()
            PictureStream.Dispose()

            FastFinderCommons.DLM.AddPreview(PictureBytes, DokId, Doc.Filename, Conn)
        End If
    End Sub

    ''' <summary>
    ''' Records which models an assembly, weldment or draft references, one row per reference, all
    ''' tied to docId. Each referenced path is replaced by the file of the same name in the
    ''' document's own folder when that file exists, so a copied project points at its local copies.
    ''' Rows are inserted one command at a time, without a transaction.
    ''' </summary>
    Private Sub InsertLinksInDB(conn As SqlConnection, doc As FFDocument, docId As Guid)
        Dim DocDirectory As String = IO.Path.GetDirectoryName(doc.Filename)
        Dim seDocumentType As Integer = doc.SEDocument.Type

        ' A weldment lists its models in WeldmentModels; they go into the same assembly-part table
        ' as assembly occurrences.
        If seDocumentType = SolidEdgeConstants.DocumentTypeConstants.igWeldmentDocument Then
            '*** SelectSet Dokument ***
            Dim weldmentDocument As SolidEdgePart.WeldmentDocument = DirectCast(doc.SEDocument, SolidEdgePart.WeldmentDocument)
            For i As Integer = 1 To weldmentDocument.WeldmentModels.Count
                ' LocalName is applied to the stored reference first, and again to the local path
                ' if one is found, so the stored name passes through it either way.
                Dim PartFilename As String = FFDocument.LocalName(weldmentDocument.WeldmentModels.Item(i).FileName)
                Dim PartPath = IO.Path.Combine(DocDirectory, IO.Path.GetFileName(PartFilename))
                If System.IO.File.Exists(PartPath) Then
                    PartFilename = FFDocument.LocalName(PartPath)
                End If

                ' Create a new database entry for this document
                Dim Command As New SqlCommand

                Command.CommandText = "INSERT INTO DLM_VerbAssembPart (AssembDokId, AssembDateiname, Assembfilename, PartDateiname, Partfilename) Values(@AssembDokId, @AssembDateiname, @Assembfilename, @PartDateiname, @Partfilename)"
                With Command.Parameters
                    .Add("@AssembDokId", SqlDbType.UniqueIdentifier).Value = docId
                    .Add("@AssembDateiname", SqlDbType.NVarChar).Value = IO.Path.GetFileName(doc.Filename)
                    .Add("@Assembfilename", SqlDbType.NVarChar).Value = doc.Filename
                    .Add("@PartDateiname", SqlDbType.NVarChar).Value = IO.Path.GetFileName(PartFilename)
                    .Add("@Partfilename", SqlDbType.NVarChar).Value = PartFilename
                End With

                Command.Connection = conn
                Try
                    Command.ExecuteNonQuery()
                Catch ex As SqlException
                    ' Only this error number is ignored, as the comment explains; any other SQL
                    ' error is rethrown to SaveDocToDB and ends the save.
                    If ex.Number = 2627 Then
                        'alles ok wenn die Fehlernummer 2627 ist 
                        ' (Doppelte Datensaetze sind in dieser Tabelle erlaubt)
                    Else
                        Throw ex
                    End If
                End Try
            Next
        End If


        ' Plain, weldment and synchronous assemblies all use the AssemblyDocument interface and
        ' its Occurrences collection. There is one attempt per occurrence, so a part used twice is
        ' inserted twice.
        If seDocumentType = SolidEdgeConstants.DocumentTypeConstants.igAssemblyDocument _
            Or seDocumentType = SolidEdgeConstants.DocumentTypeConstants.igWeldmentAssemblyDocument Or seDocumentType = SolidEdgeConstants.DocumentTypeConstants.igSyncAssemblyDocument Then
            '*** Assembly Dokument ***
            Dim assemblyDocument As SolidEdgeAssembly.AssemblyDocument = DirectCast(doc.SEDocument, SolidEdgeAssembly.AssemblyDocument)
            For i As Integer = 1 To assemblyDocument.Occurrences.Count
                Dim PartFilename As String = FFDocument.LocalName(assemblyDocument.Occurrences.Item(i).OccurrenceFileName)
                Dim PartPath = IO.Path.Combine(DocDirectory, IO.Path.GetFileName(PartFilename))
                If System.IO.File.Exists(PartPath) Then
                    PartFilename = FFDocument.LocalName(PartPath)
                End If

                ' Create a new database entry for this document
                Dim Command As New SqlCommand

                Command.CommandText = "INSERT INTO DLM_VerbAssembPart (AssembDokId, AssembDateiname, Assembfilename, PartDateiname, Partfilename) Values(@AssembDokId, @AssembDateiname, @Assembfilename, @PartDateiname, @Partfilename)"
                With Command.Parameters
                    .Add("@AssembDokId", SqlDbType.UniqueIdentifier).Value = docId
                    .Add("@AssembDateiname", SqlDbType.NVarChar).Value = IO.Path.GetFileName(doc.Filename)
                    .Add("@Assembfilename", SqlDbType.NVarChar).Value = doc.Filename
                    .Add("@PartDateiname", SqlDbType.NVarChar).Value = IO.Path.GetFileName(PartFilename)
                    .Add("@Partfilename", SqlDbType.NVarChar).Value = PartFilename
                End With

                Command.Connection = conn
                Try
                    Command.ExecuteNonQuery()
                Catch ex As SqlException
                    If ex.Number = 2627 Then
                        'alles ok wenn die Fehlernummer 2627 ist 
                        ' (Doppelte Datensaetze sind in dieser Tabelle erlaubt)
                    Else
                        Throw ex
                    End If
                End Try
            Next
        End If

        ' Draft documents store their model links in a separate table with draft and model
        ' columns.
        If seDocumentType = SolidEdgeConstants.DocumentTypeConstants.igDraftDocument Then
            '*** Draft Dokument ***
            Dim draftDocument As SolidEdgeDraft.DraftDocument = DirectCast(doc.SEDocument, SolidEdgeDraft.DraftDocument)
            For i As Integer = 1 To draftDocument.ModelLinks.Count
                Dim PartFilename As String = FFDocument.LocalName(draftDocument.ModelLinks.Item(i).FileName)
                Dim PartPath = IO.Path.Combine(DocDirectory, IO.Path.GetFileName(PartFilename))
                If System.IO.File.Exists(PartPath) Then
                    ' Unlike the other branches, LocalName runs once, after the choice, on
                    ' whichever path was chosen.
                    PartFilename = PartPath
                End If

                PartFilename = FFDocument.LocalName(PartFilename)

                ' Create a new database entry for this document
                Dim Command As New SqlCommand
                Command.CommandText = "INSERT INTO DLM_VerbDraftModell (DraftDokId, DraftDateiname, Draftfilename, ModellDateiname, Modellfilename) Values(@DraftDokId, @DraftDateiname, @Draftfilename, @ModellDateiname, @Modellfilename)"
                With Command.Parameters
                    .Add("@DraftDokID", SqlDbType.UniqueIdentifier).Value = docId
                    .Add("@DraftDateiname", SqlDbType.NVarChar).Value = IO.Path.GetFileName(doc.Filename)
                    .Add("@Draftfilename", SqlDbType.NVarChar).Value = doc.Filename
                    .Add("@ModellDateiname", SqlDbType.NVarChar).Value = IO.Path.GetFileName(PartFilename)
                    .Add("@Modellfilename", SqlDbType.NVarChar).Value = PartFilename
                End With

                Command.Connection = conn
                Try
                    Command.ExecuteNonQuery()
                Catch ex As SqlException
                    If ex.Number = 2627 Then
                        'alles ok wenn die Fehlernummer 2627 ist 
                        ' (Doppelte Datensaetze sind in dieser Tabelle erlaubt)
                    Else
                        Throw ex
                    End If
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Maps a Solid Edge document type to the extension stored in the Typ columns. Synchronous
    ''' variants share the extension of their ordered counterparts. Unknown types give an empty
    ''' string, which SaveDocToDB stores as is and which matches no link case.
    ''' </summary>
    Friend Function GetExtensionFromDocumentTypeConstants(Type As SolidEdgeConstants.DocumentTypeConstants) As String
        Try
            Select Case Type
                Case DocumentTypeConstants.igAssemblyDocument, DocumentTypeConstants.igWeldmentAssemblyDocument, DocumentTypeConstants.igSyncAssemblyDocument
                    Return ".asm"
                Case DocumentTypeConstants.igDraftDocument
                    Return ".dft"
                Case DocumentTypeConstants.igPartDocument, DocumentTypeConstants.igSyncPartDocument
                    Return ".par"
                Case DocumentTypeConstants.igSheetMetalDocument, DocumentTypeConstants.igSyncSheetMetalDocument
                    Return ".psm"
                Case DocumentTypeConstants.igWeldmentDocument
                    Return ".pwd"
                Case Else
                    Return ""
            End Select
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Groups document types into the three category kinds. Weldments count as assemblies here even
    ''' though their extension is .pwd, and anything else is Unsupported.
    ''' </summary>
    Friend Function GetKatTypeFromDocumentTypeConstants(Type As SolidEdgeConstants.DocumentTypeConstants) As FastFinderCommons.Configuration.KatType
        Try
            Select Case Type
                Case DocumentTypeConstants.igAssemblyDocument, DocumentTypeConstants.igWeldmentDocument, DocumentTypeConstants.igWeldmentAssemblyDocument,
                    DocumentTypeConstants.igSyncAssemblyDocument
                    Return FastFinderCommons.Configuration.KatType.Assembly
                Case DocumentTypeConstants.igPartDocument, DocumentTypeConstants.igSheetMetalDocument, DocumentTypeConstants.igSyncPartDocument,
                    DocumentTypeConstants.igSyncSheetMetalDocument
                    Return FastFinderCommons.Configuration.KatType.Part
                Case DocumentTypeConstants.igDraftDocument
                    Return FastFinderCommons.Configuration.KatType.Draft
                Case Else
                    Return FastFinderCommons.Configuration.KatType.Unsupported
            End Select
        Catch
            Return FastFinderCommons.Configuration.KatType.Unsupported
        End Try
    End Function

    ''' <summary>
    ''' True for part, sheet metal and weldment types, ordered or synchronous; assemblies and drafts
    ''' give False.
    ''' </summary>
    Friend Function IsMechanicalModelingTypeFromDocumentTypeConstants(Type As SolidEdgeConstants.DocumentTypeConstants) As Boolean
        Try
            If Type = DocumentTypeConstants.igPartDocument Or
                    Type = DocumentTypeConstants.igWeldmentDocument Or
                    Type = DocumentTypeConstants.igSheetMetalDocument Or
                    Type = DocumentTypeConstants.igSyncPartDocument Or
                    Type = DocumentTypeConstants.igSyncSheetMetalDocument Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The same set as IsMechanicalModelingTypeFromDocumentTypeConstants, minus weldments.
    ''' </summary>
    Friend Function HasNichtSchneiden(Type As SolidEdgeConstants.DocumentTypeConstants) As Boolean
        Try
            If Type = DocumentTypeConstants.igPartDocument Or
                    Type = DocumentTypeConstants.igSheetMetalDocument Or
                    Type = DocumentTypeConstants.igSyncPartDocument Or
                    Type = DocumentTypeConstants.igSyncSheetMetalDocument Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Ermittelt die Ebenen anhand des Pfades und des überwachten Verzeichnisses
    ''' </summary>
    ''' <param name="Doc"></param>
    ''' <returns></returns>
    Private Function GetEbenen(ByVal Doc As FFDocument) As String()
        ' Five slots, one per folder level below the watched directory, all starting empty so
        ' callers can always index 0 to 4.
        Dim Ebenen(4) As String
        Try
            Ebenen(0) = ""
            Ebenen(1) = ""
            Ebenen(2) = ""
            Ebenen(3) = ""
            Ebenen(4) = ""

            Dim Directory As String = IO.Path.GetDirectoryName(Doc.Filename)
            Dim LowerDirectory As String = Directory.ToLower
            Dim WatchDirectory As String = Config.AsString(FastFinderCommons.Configuration.ConfigItem.UeberwachtesVerzeichnis)
            Dim lowerWatchDirectory As String = WatchDirectory.ToLower
            Dim WatchDirectoryLength As Integer = 0

            ' The test ignores case, but the cut below uses the original length, which is the same
            ' for both spellings.
            If LowerDirectory.StartsWith(lowerWatchDirectory) Then
                'das überwachte Verzeichnis ist enthalten
                WatchDirectoryLength = WatchDirectory.Length
                If Directory.Length > WatchDirectoryLength Then
                    'das Überwachte Verzeichnis ist nicht die Datei selbst
                    Ebenen(0) = Directory.Substring(WatchDirectoryLength)
                    If Ebenen(0).StartsWith(IO.Path.DirectorySeparatorChar) Then
                        'abführenden Backslash entfernen
                        Ebenen(0) = Ebenen(0).Substring(1)
                    End If

                    ' Split puts each folder in its own slot. A deeper path keeps only its first
                    ' five folders, because the loop stops at index 4 and the array is never
                    ' overrun.
                    Dim Arr() As String = Split(Ebenen(0), IO.Path.DirectorySeparatorChar)
                    Dim Count As Integer = Arr.Length
                    If Count > 0 Then
                        For i As Integer = 0 To Count - 1
                            Ebenen(i) = Arr(i)
                            If i = 4 Then
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are shown to the user, and whatever slots were filled so far are still
            ' returned.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "GetEbeneFolderName")
        End Try

        Return Ebenen
    End Function

    Private Function CreateInsertCommandText(ByVal Spec As FastFinderCommons.DLM.TableSpec) As String
        Dim Text As String
        Dim FirstField As Boolean

        Text = "INSERT INTO " & Spec.Name & " "
        Text &= "("
        FirstField = True
        Dim Values As String = ""
        For Each Field As FastFinderCommons.DLM.FieldSpec In Spec.Fields
            If FirstField = False Then
                Text &= ", "
                Values &= ", "
            Else
                FirstField = False
            End If
            Text &= Field.Name
            Values &= "@" & Field.Name
        Next
        Text &= ") VALUES ("
        Text &= Values
        Text &= ")"

        Return Text
    End Function

    Private Function CreateUpdateCommandText(ByVal Spec As FastFinderCommons.DLM.TableSpec) As String
        Dim Text As String
        Dim FirstField As Boolean

        Text = "UPDATE " & Spec.Name & " "
        Text &= "SET "
        FirstField = True
        For Each Field In Spec.Fields
            If FirstField = False Then
                Text &= ", "
            Else
                FirstField = False
            End If
            Text &= Field.Name & " = @" & Field.Name
        Next

        Return Text
    End Function

    ''' <summary>
    ''' Teilt der Datenbank mit, daß Filename geöffnet wurde 
    ''' </summary>
    ''' <param name="Filename"></param>
    Public Sub SetFileIsOpen(ByVal Filename As String)
        ' IsDataAvailable creates the shared Connection on first use; when no server is configured
        ' the call does nothing.
        If IsDataAvailable(False) Then
            ' IsDataAvailable already opens an existing closed Connection, so ConnState is usually
            ' Open here and the Finally block then leaves it open.
            Dim ConnState = Connection.State
            If ConnState <> ConnectionState.Open Then
                Connection.Open()
            End If
            Try
                ' One row per opened file on this machine, stamped with the user and the time.
                Dim Command As New SqlCommand("INSERT INTO DLM_OpenDoks (Dateiname, Filename, Rechner, Anwender, EintragDB) Values(@Dateiname, @Filename, @Rechner, @Anwender, @EintragDB)", Connection)
                With Command.Parameters
                    .Add("@Dateiname", SqlDbType.NVarChar).Value = IO.Path.GetFileName(Filename)
                    .Add("@Filename", SqlDbType.NVarChar).Value = Filename
                    .Add("@Rechner", SqlDbType.NVarChar).Value = Environment.MachineName
                    .Add("@Anwender", SqlDbType.NVarChar).Value = Environment.UserName
                    .Add("@EintragDB", SqlDbType.DateTime).Value = Now
                End With
                Try
                    Command.ExecuteNonQuery()
                Catch ex As SqlException
                    ' Rows rejected with this error number are ignored; other SQL errors go to the
                    ' caller.
                    If ex.Number = 2627 Then
                        'alles ok wenn die Fehlernummer 2627 ist
                    Else
                        Throw ex
                    End If
                End Try
            Finally
                If ConnState = ConnectionState.Closed Then
                    Connection.Close()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Teilt der Datenbank mit, daß Filename nicht mehr geöffnet ist
    ''' </summary>
    ''' <param name="Filename"></param>
    Public Sub RemoveFileIsOpen(ByVal Filename As String)
        ' Removes the marker only for this machine, so the same file opened on another machine
        ' stays listed. Any error from the delete is ignored.
        If IsDataAvailable(False) Then
            Dim ConnState = Connection.State
            If ConnState <> ConnectionState.Open Then
                Connection.Open()
            End If
            Try
                Dim Command As New SqlCommand("DELETE FROM DLM_OpenDoks WHERE Filename = @Filename AND Rechner = @Rechner", Connection)
                With Command.Parameters
                    .Add("@Filename", SqlDbType.NVarChar).Value = Filename
                    .Add("@Rechner", SqlDbType.NVarChar).Value = Environment.MachineName
                End With
                Try
                    Command.ExecuteNonQuery()
                Catch
                End Try
            Finally
                If ConnState = ConnectionState.Closed Then
                    Connection.Close()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Teilt der Datenbank mit, daß für diesen Rechner keine Datei mehr geöffnet ist
    ''' </summary>
    Friend Sub SetNoFilesAreOpen()
        ' Clears every open-file marker of this machine in one statement; errors from the delete
        ' are ignored.
        If IsDataAvailable(False) Then
            Dim ConnState = Connection.State
            If ConnState <> ConnectionState.Open Then
                Connection.Open()
            End If
            Try
                Dim Command As New SqlCommand("DELETE FROM DLM_OpenDoks WHERE Rechner = @Rechner", Connection)
                With Command.Parameters
                    .Add("@Rechner", SqlDbType.NVarChar).Value = Environment.MachineName
                End With
                Try
                    Command.ExecuteNonQuery()
                Catch
                End Try
            Finally
                If ConnState = ConnectionState.Closed Then
                    Connection.Close()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' aus der Datenbank lesen
    ''' </summary>
    ''' <returns>Array, erste Dim max 3 Eintraege, zweite Dim 4 Eintraege = RevisionsBezeichnung, RevisionsDatum, RevisionsName, RevisionsText</returns>
    ''' <remarks></remarks>
    Friend Function GetAllRevisionsFromDB(ByVal sDokuBez As String, ByVal sTyp As String) As String(,)
        ' Rows are collected in a list first because the size of the final array is known only
        ' after reading.
        Dim RevArrayList As New ArrayList                       ' Eine ArrayList hat keinen festen Typ und braucht daher auch keine feste Laenge

        If sDokuBez = "" Then
            ' An empty designation gives an array with bounds (3, -1), four fields by zero rows,
            ' so callers can still ask for its bounds.
            Dim EmptyArray(3, -1) As String           ' hier wird ein leeres 2-dim Array zurueckgegeben
            Return EmptyArray
        End If

        Try
            ' NOT LIKE without wildcards acts as an inequality here, dropping RevBez values 0, 00
            ' and the one- and two-space strings.
            Dim sqlSELECT = "SELECT RevBez, Revision, Revision_von, Revision_Text FROM DLM_SldEdgeDoks WHERE DokuBez = @DokuBez AND Typ = @Typ AND RevBez NOT LIKE '0' " &
                " AND RevBez NOT LIKE '00' " &
                " AND RevBez NOT LIKE ' ' " &
                " AND RevBez NOT LIKE '  ' ORDER BY RevBez"
            ' Uses the shared Connection without opening it, so it must already be open; otherwise
            ' the error is shown and an empty array is returned.
            Dim SQLCommand As New SqlCommand(sqlSELECT, Connection)

            With SQLCommand.Parameters
                .Add("@DokuBez", SqlDbType.NVarChar).Value = sDokuBez
                .Add("@Typ", SqlDbType.NVarChar).Value = sTyp
            End With

            Dim SQLReader As SqlDataReader = SQLCommand.ExecuteReader()
            Try
                Do While SQLReader.Read()
                    RevArrayList.Add(New String() {SQLReader.Item("RevBez"), SQLReader.Item("Revision"), SQLReader.Item("Revision_von"), SQLReader.Item("Revision_Text")})
                Loop

            Finally
                SQLReader.Close()
            End Try
        Catch ex As Exception
            ' Any error, including one while reading, is shown, and the rows read so far are still
            ' returned.
            FastFinderCommons.Utils.ExceptionBox("GetAllRevisionsFromDB", ex)
        Finally
        End Try

        ' Transposed on copy: list entry i, field j lands at RevArray(j, i), with field 0 RevBez,
        ' 1 Revision, 2 Revision_von and 3 Revision_Text; three rows give bounds (3, 2).
        Dim RevArray(3, (RevArrayList.Count - 1)) As String

        For i = 0 To (RevArrayList.Count - 1)
            For j = 0 To 3
                RevArray(j, i) = CType(RevArrayList(i), String())(j)
            Next
        Next

        Return RevArray

    End Function

    ''' <summary>
    ''' Prueft ob DB verfuegbar
    ''' </summary>
    ''' <param name="Interactive">Bei True Abfrage in MsgBox</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Friend Function IsDataAvailable(Optional ByVal Interactive As Boolean = False) As Boolean
        ' With a Connection already set up, it only reopens a closed one and reports success
        ' without reloading the config or the categories.
        If Not (Connection Is Nothing) Then
            If Connection.State = ConnectionState.Closed Then
                Connection.Open()
            End If
            Return True
        Else
            ' First use: without a saved server name nothing can be connected, and Interactive
            ' only decides whether the user is told.
            Dim Servername As String = FastFinderCommons.Configuration.ConfigClass.ReadServername()
            If Servername Is Nothing Then
                If Interactive Then
                    MsgBox("Bitte wählen Sie zuerst über den Menüpunkt ""Server..."" den Rechner mit der FastFinder-Datenbank aus.", MsgBoxStyle.Exclamation, "Kein Server ausgewählt")
                End If
                Return False
            End If
            Try
                ' The order matters: the server name must be set before DLM.sqlConnection and the
                ' login name are used to load Config and become the shared Connection.
                DLM.ServerName() = Servername
                Config.Load(DLM.sqlConnection, DLM.LoginName)
                Connection = DLM.sqlConnection

                ' Kategorien aus der Datenbank kopieren
                Dim AdapterAssemb As New SqlDataAdapter("SELECT * FROM DLM_Kategorien_Baugruppen", Connection)
                KatAssemb = New DataTable
                Try
                    AdapterAssemb.Fill(KatAssemb)
                Catch ex As System.Exception
                    KatAssemb = Nothing
                End Try

                Dim AdapterPart As New SqlDataAdapter("SELECT * FROM DLM_Kategorien_Bauteile", Connection)
                KatPart = New DataTable
                Try
                    AdapterPart.Fill(KatPart)
                Catch ex As System.Exception
                    KatPart = Nothing
                End Try

                Dim AdapterDraft As New SqlDataAdapter("SELECT * FROM DLM_Kategorien_Draft", Connection)
                KatDraft = New DataTable
                Try
                    AdapterDraft.Fill(KatDraft)
                Catch ex As System.Exception
                    KatDraft = Nothing
                End Try

            Catch ex As SqlException
                ' Resetting Connection makes the next call repeat the full setup.
                Connection = Nothing
                If Interactive Then
                    MsgBox(ex.Message, vbCritical, "Fehler")
                End If
                Return False
            Catch ex As Exception
                ' Other errors leave Connection as already assigned, so a later call takes the
                ' short path above.
                If Interactive Then
                    FastFinderCommons.Utils.ExceptionBox("Ausnahmefehler beim Laden der Daten vom Server.", ex)
                End If
                Return False
            End Try
            Return True
        End If
    End Function

    ''' <summary>
    ''' Prueft ob Tabelle existiert
    ''' </summary>
    ''' <param name="TableName">Tabellenname</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Friend Function TableExists(ByVal Conn As SqlConnection, ByVal TableName As String) As Boolean
        ' Opens a closed connection for the check and closes it again only if it was closed on
        ' entry.
        Dim ConnState = Conn.State
        If ConnState <> ConnectionState.Open Then
            Conn.Open()
        End If
        Try
            ' The name is concatenated into the SQL text rather than passed as a parameter, so it
            ' must be a plain table name. Any error, such as a missing table, gives False; a
            ' successful count always returns a value, which gives True.
            Dim SqlCommand As New SqlCommand("SELECT count(*) FROM " & TableName, Conn)
            Try
                Dim No = SqlCommand.ExecuteScalar()
                Return No IsNot Nothing
            Catch
                Return False
            End Try
        Finally
            If ConnState = ConnectionState.Closed Then
                Conn.Close()
            End If
        End Try
    End Function


    ' ************ Leistungsanalyse *****************
    Private PerfTimings As Hashtable = New Hashtable
    ''' <summary>
    ''' Stores the start time under Id; PerfEnd with the same Id must follow to print the elapsed
    ''' time to the debug output.
    ''' </summary>
    Private Sub PerfBegin(ByVal Id As String)
        PerfTimings(Id) = Now
    End Sub

    Private Sub PerfEnd(ByVal Id As String, ByVal s As String)
        ' The elapsed time is taken from Now, so its resolution is that of the system clock.
        Dim Ts As TimeSpan = Now.Subtract(CType(PerfTimings(Id), DateTime))
        Debug.WriteLine(Id & ": " & Ts.ToString() & s)
    End Sub

End Module
