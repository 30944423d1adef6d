''' <summary>
''' Declares small contracts through which views report their tree level, selected node path,
''' report, filter and cancel state as read-only properties, plus two parameterless requests for a
''' toolbar refresh; nothing here has behavior, so every rule comes from the implementing classes.
''' </summary>
Public Interface IToolBarUpdate
    ReadOnly Property isFilterEnabled() As Boolean
    ReadOnly Property isTreeviewChecked() As Boolean
End Interface

Public Interface IReportPaneInfo
    ReadOnly Property isEditReportPane() As Boolean
End Interface

Public Interface IFavoriteGroupsInfo
    ReadOnly Property groupName() As String
    ReadOnly Property isSavedGroup() As Boolean
End Interface

Public Interface IBuiltinReports
    ''' <summary>
    ''' Unlike the other properties in these interfaces, this one is read-write, so implementers
    ''' must also supply a setter.
    ''' </summary>
    Property ischildlevel() As Boolean
End Interface

Public Interface ICustomReportsLevelInfo
    ReadOnly Property isSitesLevel() As Boolean
    ReadOnly Property isServerLevel() As Boolean
    ReadOnly Property isGroupLevel() As Boolean
    ReadOnly Property ExportorPreviewQuery() As String
    ReadOnly Property FilterStatus() As String
End Interface

Public Interface IToolBarUpdate2
    Sub SendRequestInvalidateToolBar()
End Interface

Public Interface ICustomReportInfo
    ReadOnly Property SavedCustomReportName() As String
    ReadOnly Property CustomCurrentQuery() As String
    ReadOnly Property CustomResultQuery() As String
End Interface

Public Interface ICustomReports
    ReadOnly Property ISCancelSiteCollection() As Boolean
End Interface

Public Interface IAppPoolsInfo
    ReadOnly Property isAppServerLevel() As Boolean
    ReadOnly Property isAppPoolLevel() As Boolean
    ''' <summary>
    ''' IWebSitesInfo declares a member with the same name and type, so a class implementing both
    ''' interfaces can list both in one Implements clause and serve them with a single property.
    ''' </summary>
    ReadOnly Property selectedNodePath() As String
End Interface

Public Interface ITreeViewToolBarUpdate
    Sub SendRequestCheckedToolBar()
End Interface

Public Interface IWebSitesInfo
    ReadOnly Property isWebsitesServerLevel() As Boolean
    ReadOnly Property isDirectoryLevel() As Boolean
    ReadOnly Property isApplicationLevel() As Boolean
    ReadOnly Property isSitesLevel() As Boolean
    ReadOnly Property selectedNodePath() As String
End Interface

Public Interface ISchedule
    ReadOnly Property IsCancelSchedule() As Boolean
End Interface
