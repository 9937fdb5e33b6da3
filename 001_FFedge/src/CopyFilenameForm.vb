' Prepares the target path for saving a Solid Edge document as a copy, and lets the user replace
' the file name through the frmAssiDateiname helper dialog. Assigning Original picks both folder
' and name. An unsaved document gets a folder remembered in the configuration, and a saved one
' keeps its own folder. The name comes from frmAssiDateiname.AutoGenerateFileName when
' AutoGenerateFilename is enabled, otherwise from a fixed or existing name. The extension left in
' ButtonAssi.Tag is reused by ButtonAssi_Click, and the single helper form made in the constructor
' lives until this form is disposed.
Imports FastFinderCommons.Configuration

Friend Class CopyFilenameForm

    ''' <summary>
    ''' Created once in the constructor and reused for automatic generation and for every helper
    ''' dialog; disposed together with this form.
    ''' </summary>
    Dim frmAssiDateiname As frmAssiDateiname
    ''' <summary>
    ''' Name part with a leading backslash, appended to the chosen folder in Original, so the folder
    ''' values it is joined to are expected without a trailing backslash.
    ''' </summary>
    Dim GeneratedFileName As String = ""

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.frmAssiDateiname = New frmAssiDateiname

    End Sub

    Public Overridable WriteOnly Property Original() As FFDocument
        Set(ByVal value As FFDocument)
            Dim ext As String = Data.GetExtensionFromDocumentTypeConstants(value.SEDocument.Type)
            Dim neueDatei As String
            Dim dft As SolidEdgeFramework.SolidEdgeDocument

            ' A document that has never been saved has a FullName equal to its bare Name, which is
            ' how the unsaved case is told apart.
            If value.SEDocument.FullName = value.SEDocument.Name Then
                'Wenn die Datei noch nicht gespeichert wurde
                neueDatei = ""
                Me.TextBoxFilename.Text = ""
                Me.OriginalFolder = Nothing
                Me.Text = "Neues Dokument speichern unter"


                If Data.Config.AsBoolean(ConfigItem.AutoGenerateFilename, Nothing) Then
                    Me.frmAssiDateiname.Erweiterung = ext
                    Me.frmAssiDateiname.Connection = Me.Connection
                    frmAssiDateiname.AutoGenerateFileName()
                    GeneratedFileName = "\" & Me.frmAssiDateiname.GenFilename
                Else
                    ' Example: extension .par, no automatic naming and a last part folder of
                    ' C:\parts give C:\parts\neu.par.
                    GeneratedFileName = "\neu" & ext
                End If

                ' Any exception here is swallowed and leaves neueDatei empty, so Filename becomes
                ' an empty string.
                Try
                    Select Case ext
                        Case ".dft"
                            Try
                                ' A draft prefers the path of its first model with the extension
                                ' changed to .dft, and GeneratedFileName is not used then. A
                                ' missing model or an exception falls back to the last draft
                                ' folder.
                                dft = value.FirstModel
                                If Not dft Is Nothing Then
                                    neueDatei = System.IO.Path.ChangeExtension(FFDocument.LocalName(dft.FullName), ".dft")
                                Else
                                    neueDatei = Data.Config.AsString(ConfigItem.LastDraftFolder, Nothing) & GeneratedFileName
                                End If

                            Catch
                                neueDatei = Data.Config.AsString(ConfigItem.LastDraftFolder, Nothing) & GeneratedFileName
                            End Try
                        Case ".asm", ".pwd"
                            neueDatei = Data.Config.AsString(ConfigItem.LastAssemblyFolder, Nothing) & GeneratedFileName
                        Case Else
                            neueDatei = Data.Config.AsString(ConfigItem.LastPartFolder, Nothing) & GeneratedFileName
                    End Select
                Catch
                End Try
                Me.Filename = neueDatei
            Else
                ' A form named NewRevisionForm always keeps the original file name and never asks
                ' for a generated one.
                If Me.Name = "NewRevisionForm" Then
                    GeneratedFileName = "\" & System.IO.Path.GetFileName(value.Filename)
                Else
                    If Data.Config.AsBoolean(ConfigItem.AutoGenerateFilename, Nothing) Then
                        Me.frmAssiDateiname.Erweiterung = ext
                        Me.frmAssiDateiname.Connection = Me.Connection
                        frmAssiDateiname.AutoGenerateFileName()
                        GeneratedFileName = "\" & Me.frmAssiDateiname.GenFilename
                    Else
                        GeneratedFileName = "\" & System.IO.Path.GetFileName(value.Filename)
                    End If

                End If
                Me.OriginalFolder = System.IO.Path.GetDirectoryName(value.Filename)
                ' Example: C:\a\b.par without automatic naming gives OriginalFolder C:\a and
                ' Filename C:\a\b.par again.
                Me.Filename = System.IO.Path.GetDirectoryName(value.Filename) & GeneratedFileName
                Me.Text = "Kopie speichern unter"
            End If
            'Erweiterung:
            Me.ButtonAssi.Tag = System.IO.Path.GetExtension(Me.Filename)

        End Set
    End Property

    Private Sub ButtonAssi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAssi.Click

        Dim ext As String
        With Me.frmAssiDateiname
            ' The extension is taken from the typed name first, then from ButtonAssi.Tag, and is
            ' empty if neither exists.
            If Me.TextBoxFilename.Text <> "" Then
                ext = System.IO.Path.GetExtension(Me.TextBoxFilename.Text)
            Else
                If Not Me.ButtonAssi.Tag Is Nothing Then
                    ext = CStr(Me.ButtonAssi.Tag)
                Else
                    ext = ""
                End If
            End If
            .Erweiterung = ext
            .Connection = Me.Connection
            ' The dialog is modal and owned by this form, and only OK replaces the text box
            ' content.
            If .ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Me.TextBoxFilename.Text = .GenFilename
            End If
        End With
    End Sub

    ''' <summary>
    ''' The helper is disposed here because a form shown with ShowDialog is not disposed when it
    ''' closes.
    ''' </summary>
    Private Sub CopyFilenameForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If Not Me.frmAssiDateiname Is Nothing Then
            Me.frmAssiDateiname.Dispose()
        End If
    End Sub
End Class
