Namespace Configuration

    ''' <summary>
    ''' Every setting the two parts read or write. Where the parts name one setting differently,
    ''' the later names are aliases of the first one: they share its value, and DLM_Ini2 stores the
    ''' setting under the first name (see ConfigClass.StorageName).
    ''' </summary>
    Public Enum ConfigItem
        ' --- per user ---
        ' Group of a user (a UserGroup value).
        UserGroup = 1
        User = UserGroup
        User_Gruppe = UserGroup
        CurrentUserGroup = UserGroup
        ' Permission objects of the groups.
        User_Permissions_Anwender
        Anwender = User_Permissions_Anwender
        AnwenderPermissions = User_Permissions_Anwender
        AnwenderOptions = User_Permissions_Anwender
        User_Permissions_Pruefer
        Pruefer = User_Permissions_Pruefer
        PrueferPermissions = User_Permissions_Pruefer
        PrueferOptions = User_Permissions_Pruefer
        User_Permissions_Viewer
        Viewer = User_Permissions_Viewer
        EMail
        User_Email = EMail
        ADMailAddy_51 = EMail
        [Alias]
        User_Alias = [Alias]
        User_UserNameFull = [Alias]
        Kuerzel

        ' --- mail account ---
        SMTPSenderAdress
        DefaultSenderEMail_117 = SMTPSenderAdress
        SMTPServer
        SMTPHost_118 = SMTPServer
        SMTPUser
        SMTPLogin_119 = SMTPUser
        SMTPPassword
        SMTPPassword_120 = SMTPPassword

        ' --- folders and templates ---
        WatchFolder
        UeberwachtesVerzeichnis = WatchFolder
        Data_ProductsLocation = WatchFolder
        NetworkDrive = WatchFolder
        WorkingDirWatch = WatchFolder
        StartPath_SolidEdgeFiles = WatchFolder
        ' Folder of the licence file.
        CheckInLogfilePath
        App_InstallVerzeichnis = CheckInLogfilePath
        DatabaseServer = CheckInLogfilePath
        ' Last folder a file of each type was saved to.
        DirPart
        LastPartFolder = DirPart
        DirAsm
        LastAssemblyFolder = DirAsm
        DirDraw
        LastDraftFolder = DirDraw
        ' Template chosen for an in-place part (document type 10) and for the other case.
        LastPar
        Data_DefaultTemplate_Part = LastPar
        LastPsm
        Data_DefaultTemplate_InPlace = LastPsm
        ImportFile
        ExportFile

        ' --- names shown for the document fields ---
        DocumentDescriptionAlias
        MDFormDocuBez = DocumentDescriptionAlias
        DokuBez = DocumentDescriptionAlias
        DokumBez = DocumentDescriptionAlias
        DocumentDescription = DocumentDescriptionAlias
        Data_Description_Header1 = DocumentDescriptionAlias
        PartNumberAlias
        MdFormArtikelnummer = PartNumberAlias
        ArtikelNr = PartNumberAlias
        ArticleNumber = PartNumberAlias
        Data_ItemNumber = PartNumberAlias
        ProjectAlias
        MDFormProjekt = ProjectAlias
        Project = ProjectAlias
        Data_Project = ProjectAlias
        TitleAlias
        MDFormTitelName = TitleAlias
        Title = TitleAlias
        Data_Title = TitleAlias
        SubjectAlias
        MDFormThemaName = SubjectAlias
        Subject = SubjectAlias
        Data_Subject = SubjectAlias
        ManagerAlias
        MDFormManagerName = ManagerAlias
        Manager = ManagerAlias
        Data_Manager = ManagerAlias
        CompanyAlias
        MdFormFirmaName = CompanyAlias
        Company = CompanyAlias
        Data_Company = CompanyAlias
        CommentsAlias
        MdFormKommentarName = CommentsAlias
        Comment = CommentsAlias
        Data_Comments = CommentsAlias
        CategoryAlias
        MdFormKategorieName = CategoryAlias
        Category = CategoryAlias
        Data_Category = CategoryAlias
        MaterialAlias
        MDFormMaterial = MaterialAlias
        Material = MaterialAlias
        Data_Material = MaterialAlias
        ' The three user fields: one name each, both the custom property that holds the field
        ' and the caption shown for it.
        GroupNameAlias
        PartName1 = GroupNameAlias
        prop_Benennung1 = GroupNameAlias
        MDFormBenennung1 = GroupNameAlias
        Wording1 = GroupNameAlias
        Data_Designation = GroupNameAlias
        DescriptionAlias
        PartName2 = DescriptionAlias
        prop_Benennung2 = DescriptionAlias
        MDFormBenennung2 = DescriptionAlias
        Wording2 = DescriptionAlias
        Data_Designation2 = DescriptionAlias
        VendorPartNumberAlias
        PartName3 = VendorPartNumberAlias
        prop_Benennung3 = VendorPartNumberAlias
        MDFormBenennung3 = VendorPartNumberAlias
        Wording3 = VendorPartNumberAlias
        Data_Designation3 = VendorPartNumberAlias
        ' Texts of the document states 0 to 5.
        Status0Text
        Status1Text
        Status2Text
        Status3Text
        Status4Text
        Status5Text

        ' --- lists ---
        KeywordsList
        Schlüsselwortliste = KeywordsList
        MaterialList
        Materialwortliste = MaterialList

        ' --- special tables ---
        Special1Active
        Special1Name
        Special1Path
        Special2Active
        Special2Name
        Special2Path
        Special3Active
        Special3Name
        Special3Path

        ' --- behaviour ---
        ' Mandatory fields are checked.
        ChangeRequestRequired
        Data_UseMustFields_ON_OFF = ChangeRequestRequired
        MandatoryFieldsEnabled = ChangeRequestRequired
        ' Out-of-date drawing views are updated when a draft is activated.
        ChangeStatus2DraftToStatus3Released
        Data_IsShowReviewLayer_Drawing_ON_OFF = ChangeStatus2DraftToStatus3Released
        ' File names come from the file name assistant.
        ShowFilenameAssistant
        AutoGenerateFilename = ShowFilenameAssistant
        ' The assistant looks at the names of all document types.
        FilenameAssistantApplyToAllTypes
        DisplayAllPar = FilenameAssistantApplyToAllTypes
        FileNameMode
        Prefix_Chars
        LfdNr_Prefix
        LfdNr_Anzahl
        LfdNr_Postfix
        AutoCompleteTimeOut
        UsePreview
        Fe_Anzahl_Revisionen
        Fe_Schriftkopf_FromDraft

        ' --- revisions ---
        ' New revisions only of released documents.
        RevisionEnable
        OnlyReleasedDocs = RevisionEnable
        ' Revision values are also kept in per-revision custom properties named prefix &
        ' revision & postfix.
        RevisionUseRevision
        prop_Revision_Erhoehung_automatisch = RevisionUseRevision
        RevisionDescriptionPrefix
        prop_RevisionOffset = RevisionDescriptionPrefix
        RevisionDescriptionPostfix
        prop_RevisionSuffix = RevisionDescriptionPostfix
        RevisionDatePrefix
        prop_RevisionAmOffBezKey = RevisionDatePrefix
        RevisionDatePostfix
        prop_RevisionAmSufBezKey = RevisionDatePostfix
        RevisionNamePrefix
        prop_RevisionVonOffBezKey = RevisionNamePrefix
        RevisionNamePostfix
        prop_RevisionVonSufBezKey = RevisionNamePostfix
        RevisionTextPrefix
        prop_RevText_OffBezKey = RevisionTextPrefix
        RevisionTextPostfix
        prop_RevText_SufBezKey = RevisionTextPostfix
        RevisionTextBoxMaximum
        prop_RevText_Length = RevisionTextBoxMaximum
        RevisionShowOldRevisions
        ' How a revision is told from a file name: separator, length and digits only ("1").
        RevSeparator
        RevLength
        RevDigitsOnly
    End Enum

End Namespace
