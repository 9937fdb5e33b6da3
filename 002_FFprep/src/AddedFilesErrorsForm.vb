''' <summary>
''' The error list of the add wizard's result page (AddToDBForm.ButtonSeeErrors). Retrying is the
''' page's own button "Fehlgeschlagene Dateien erneut versuchen", so this list has no retry button:
''' it shows the reasons, lets single entries be discarded, and Execute hands the remaining entries
''' back in the list it was given.
''' </summary>
Public Class AddedFilesErrorsForm
    Inherits SelectedFilesErrorsForm

    Public Sub New()
        MyBase.New()
        ShowRetryButton = False
    End Sub

End Class
