Imports System.ComponentModel

Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The entries of the menu shortcuts. The value is the MenuItems.MenuItemID the seed writes and
    ''' the Description is its DisplayText (at most 50 characters). The menu type follows from the
    ''' member name (Configure/Option/Manage, Report, Search, else Action).
    ''' </summary>
    Public Enum MenuItems
        ''' <summary>
        ''' Values run from 1 to 99 with no gaps, in ordinal order of the member names;
        ''' BirthDeathReport (11) comes before BirthcopiesPrinted (13) because an upper-case D sorts
        ''' before a lower-case c. The value is the stored MenuItemID. Putting a new entry in by
        ''' name would renumber every later entry and so change ids that rows already hold. Adding
        ''' it at 100 leaves them as they are.
        ''' </summary>
        <Description("Access User Alerts")>
        AccessUserAlerts = 1
        <Description("Add Abstract/Torrens Wildcard")>
        AddAtWildcard = 2
        <Description("Add Marriage License")>
        AddMarriageLicense = 3
        <Description("Add Marriage License Wildcard")>
        AddMlWildcard = 4
        <Description("Add Torrens")>
        AddTorrens = 5
        ''' <summary>
        ''' By the summary's rule, Report makes this a Report shortcut. The five Add entries above
        ''' hold none of the listed words, so they fall to Action.
        ''' </summary>
        <Description("Audit Report")>
        AuditReport = 6
        <Description("Batch Builder")>
        BatchBuilder = 7
        <Description("Batch Search")>
        BatchSearch = 8
        ''' <summary>
        ''' At 37 characters this is the longest Description here, well within the 50 that
        ''' DisplayText allows.
        ''' </summary>
        <Description("Birth/Death Override Remaining Copies")>
        BdOverrideRemaining = 9
        <Description("Birth/Death Override Validation")>
        BdOverrideValidation = 10
        <Description("Birth/Death Report")>
        BirthDeathReport = 11
        ''' <summary>
        ''' Wildcard is not one of the rule's words, so this entry and the two Add Wildcard entries
        ''' are Action shortcuts.
        ''' </summary>
        <Description("Birth/Death Wildcard")>
        BirthDeathWildcard = 12
        <Description("Birth Copies Printed")>
        BirthcopiesPrinted = 13
        <Description("Business Forms Designer")>
        BusinessFormsDesigner = 14
        <Description("Business Registration Application")>
        BusinessRegApplication = 15
        <Description("Cancel Title Report")>
        CancelTitleReport = 16
        <Description("Cash Receipting Report")>
        CashReceiptingReport = 17
        <Description("Cashier Performance Report")>
        CashierPerformanceReport = 18
        ''' <summary>
        ''' Configure puts this entry in Config. UpliftBeginningBalance (96) has no listed word and
        ''' lands in Action.
        ''' </summary>
        <Description("Configure Beginning Balance")>
        ConfigureBeginningBalance = 19
        <Description("Configure Book Types")>
        ConfigureBookTypes = 20
        <Description("Configure Instrument Types")>
        ConfigureInstrumentTypes = 21
        <Description("Configure Labels")>
        ConfigureLabels = 22
        <Description("Configure Production Table")>
        ConfigureProdTable = 23
        <Description("Configure Production Table Copy")>
        ConfigureProdTableCopy = 24
        <Description("Configure SVQ Utility")>
        ConfigureSvqUtility = 25
        <Description("Configure Title Fees")>
        ConfigureTitleFees = 26
        <Description("Configure Torrens Title Settings")>
        ConfigureTorrensTitleSettings = 27
        <Description("Configure Users")>
        ConfigureUsers = 28
        <Description("Configure Will Flag")>
        ConfigureWillFlag = 29
        ''' <summary>
        ''' A Description need not echo its member name. Here the name has Xfer where the text reads
        ''' Transfer, and PayOrderInstReport (72) shows "Pay Order Report". The id, not the text,
        ''' identifies the row, so the text can change while the id stays fixed.
        ''' </summary>
        <Description("Configure Transfer Flag")>
        ConfigureXferFlag = 30
        <Description("Customer Balance Report")>
        CustomerBalanceReport = 31
        <Description("Customer Detail Report")>
        CustomerDetailReport = 32
        <Description("Customer Report")>
        CustomerReport = 33
        <Description("Direct Indexing")>
        DirectIndexing = 34
        ''' <summary>
        ''' Search makes DocSearchPn, DocSearchRec and DocSearchTitle all Search shortcuts. Only
        ''' their Descriptions and their ids, 35 to 37, tell them apart.
        ''' </summary>
        <Description("Document Search by Party Name")>
        DocSearchPn = 35
        <Description("Document Search (Recorder)")>
        DocSearchRec = 36
        <Description("Document Search (Titles)")>
        DocSearchTitle = 37
        <Description("Document Indexing Report")>
        DocumentIndexingReport = 38
        <Description("Document Module Create")>
        DocumentModuleCreate = 39
        <Description("Document Performance Report")>
        DocumentPerformanceReport = 40
        <Description("Document Statistics Report")>
        DocumentStatisticsReport = 41
        <Description("Document Status Report")>
        DocumentStatusReport = 42
        <Description("Edit Vendors")>
        EditVendors = 43
        <Description("Email Images")>
        EmailImages = 44
        <Description("Enable User Access")>
        EnableUserAccess = 45
        <Description("FNR Report")>
        FnrReport = 46
        <Description("Label Design Tool")>
        LabelDesignTool = 47
        <Description("License Search")>
        LicenseSearch = 48
        <Description("Lien Search")>
        LienSearch = 49
        <Description("Marriage Applications Received")>
        MarriageAppReceived = 50
        <Description("Mortgage Registration Report")>
        MortgageRegistrationReport = 51
        <Description("My Workflow")>
        MyWorkflow = 52
        <Description("ND Re-Transfer Report")>
        NDReTransferReport = 53
        <Description("New Receipt Search")>
        NewReceiptSearch = 54
        <Description("New Title Search")>
        NewTitleSearch = 55
        <Description("Options Business Renewal Designer")>
        OptionsBusinessRenewalDesigner = 56
        ''' <summary>
        ''' Only the Options and Configure entries like this one hold words from two groups, and
        ''' both words give Config. The type therefore does not depend on which word is tested
        ''' first.
        ''' </summary>
        <Description("Options Configure City/Subdivision")>
        OptionsConfigureCitySub = 57
        <Description("Options Configure Party Lookup List")>
        OptionsConfigurePartyLookupList = 58
        <Description("Options Marriage")>
        OptionsMarriage = 59
        <Description("Options Module")>
        OptionsModule = 60
        <Description("Options Module Marriage")>
        OptionsModuleMarriage = 61
        <Description("Options Module Titles")>
        OptionsModuleTitles = 62
        <Description("Options Module Torrens Title")>
        OptionsModuleTorrensTitle = 63
        <Description("Options Module Will")>
        OptionsModuleWill = 64
        <Description("Options Title Application")>
        OptionsTitleApp = 65
        <Description("Options Title Appearance")>
        OptionsTitleAppearance = 66
        <Description("Options Title Lien")>
        OptionsTitleLien = 67
        <Description("Options Titles")>
        OptionsTitles = 68
        <Description("Options Torrens Title")>
        OptionsTorrensTitle = 69
        <Description("Options Torrens Title Designer")>
        OptionsTorrensTitleDesigner = 70
        <Description("Options Will")>
        OptionsWill = 71
        <Description("Pay Order Report")>
        PayOrderInstReport = 72
        <Description("Print Labels")>
        PrintLabels = 73
        <Description("Re-Transfer Report")>
        ReTransferReport = 74
        <Description("Receipt Report")>
        ReceiptReport = 75
        <Description("Received Stamp")>
        ReceivedStamp = 76
        ''' <summary>
        ''' ReportDesigner and ReportLetterRejectionQueue get the Report type from the word Report
        ''' in their names, the same as the entries that end in Report.
        ''' </summary>
        <Description("Report Designer")>
        ReportDesigner = 77
        <Description("Report Letter Rejection Queue")>
        ReportLetterRejectionQueue = 78
        <Description("Return Batch")>
        ReturnBatch = 79
        <Description("Return Label Listings")>
        ReturnLabelListings = 80
        <Description("Return Rejected")>
        ReturnRejected = 81
        <Description("SD Re-Transfer Report")>
        SDReTransferReport = 82
        ''' <summary>
        ''' Setup is not one of the rule's words, so this entry and the two Setup Torrens entries
        ''' after it are Action shortcuts, unlike the Options entries that take Config.
        ''' </summary>
        <Description("Setup Marriage License Defaults")>
        SetupMarriageLicenseDefaults = 83
        <Description("Setup Torrens Defaults")>
        SetupTorrensDefaults = 84
        <Description("Setup Torrens Preferences")>
        SetupTorrensPreferences = 85
        <Description("Table Activity Report")>
        TableActivityReport = 86
        <Description("Table Assignment Report")>
        TableAssignmentReport = 87
        <Description("Table Monitor Report")>
        TableMonitorReport = 88
        <Description("Time Check Report")>
        TimeCheckReport = 89
        <Description("Title Global Search")>
        TitleGlobalSearch = 90
        <Description("Title Name Search")>
        TitleNameSearch = 91
        <Description("Title Performance Report")>
        TitlePerformanceReport = 92
        <Description("Title Search")>
        TitleSearch = 93
        <Description("Title VIN Report")>
        TitleVinReport = 94
        ''' <summary>
        ''' TvinSearch is a Search shortcut because of its Search. TitleVinReport (94), just above
        ''' it, is a Report shortcut.
        ''' </summary>
        <Description("TVIN Search")>
        TvinSearch = 95
        <Description("Uplift Beginning Balance")>
        UpliftBeginningBalance = 96
        <Description("Uplift Titles")>
        UpliftTitles = 97
        <Description("Uplift Torrens")>
        UpliftTorrens = 98
        ''' <summary>
        ''' This is the last and highest id, 99. Report makes it a Report shortcut, as with
        ''' TableActivityReport (86).
        ''' </summary>
        <Description("User Activity Report")>
        UserActivityReport = 99
    End Enum

End Namespace
