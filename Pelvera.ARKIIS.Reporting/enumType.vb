''' <summary>
''' Enum Value for applicaton recycling
''' </summary>
''' <remarks></remarks>
<Flags()> _
Enum AppRecycleLogEventFlags
    ''' <summary>
    ''' Each value is 1 shifted left by the amount shown, so each reason is one bit and several can
    ''' be combined in one mask.
    ''' </summary>
    LogEventFlagTimeInterval = 1 ' 1H Shift Value is 0
    LogEventFlagRequests = 2 ' 2H Shift Value is 1
    LogEventFlagSpecificTime = 4 ' 4H Shift Value is 2
    LogEventFlagMemory = 8 ' 8H Shift Value is 3
    LogEventFlagIsapiUnhealthy = 16 ' 10H Shift Value is 4
    LogEventFlagManualRecycle = 32 ' 20H Shift Value is 5
    LogEventFlagConfigChange = 64 ' 40H Shift value is 6
    LogEventFlagPrivateMemory = 128 '80H Shift value is 7
End Enum

''' <summary>
''' Enum Value for DirectoryBrowsing
''' </summary>
''' <remarks></remarks>
<Flags()> _
Enum DirectoryBrowsingFlags

    ''' <summary>
    ''' The value 1 has no name, so a mask with that bit set will not fully map to names.
    ''' </summary>
    BrowsingFlagNone = 0
    BrowsingFlagDate = 2
    BrowsingFlagTime = 4
    BrowsingFlagSize = 8
    BrowsingFlagExtension = 16
    BrowsingFlagLongdate = 32

End Enum

''' <summary>
''' Enum Value for comPlus appolication
''' </summary>
''' <remarks></remarks>
<Flags()> _
Enum comPlusappServiceFlags
    appServiceNone = 0
    appServiceEnableTracker = 1
    appServiceEnableSidebysideCom = 2
    appServiceUsePartition = 4
End Enum

''' <summary>
''' Enum Value for handler mapping
''' </summary>
''' <remarks></remarks>
<Flags()> _
Enum HandlerMappingFlags

    accessPolicyNone = 0
    accessPolicyRead = 1
    accessPolicyWrite = 2
    accessPolicyExcute = 4
    ''' <summary>
    ''' The values skip bits and are fixed bit positions rather than a sequence. Renumbering them
    ''' changes what a stored mask means.
    ''' </summary>
    accessPolicySource = 16
    accessPolicyScript = 512
    accessPolicyNoRemoteWrite = 1024
    accessPolicyNoRemoteRead = 4096
    accessPolicyNoRemoteExecute = 8192
    accessPolicyNoRemoteScript = 16384

End Enum
