Imports System.Data.OleDb
Imports Pelvera.Office.Application.Logging

Partial Public Class dataCollector

#Region "Get ASP Settings"

    ''' <summary>
    ''' Gets asp settings.
    ''' </summary>
    ''' <param name="objCn">connection object</param>
    ''' <returns>true if asp settings collected</returns>
    Public Function getASPSettings(ByVal objCn As Object) As Boolean
        ' Each of the six groups (behaviour, debugging, session, limits, cache, COM+) gets its own
        ' adapter, used only to hold its InsertCommand; no DataSet is filled or updated. objCn
        ' must be an already open OleDbConnection, because its conversion throws on any other type and
        ' ExecuteNonQuery needs an open connection. Either failure is logged and turns into a
        ' False result. The method never opens, closes or disposes objCn, so the caller keeps
        ' ownership of it.
        Dim dbcmdASPBehaviorSettings As New OleDbDataAdapter()
        ' Each adapter is created outside the Try, so the Finally block can reach all six on both
        ' the success and the failure path. A group whose turn never came still has an adapter but
        ' no InsertCommand.
        Dim dbcmdASPDebuggingSettings As New OleDbDataAdapter()
        Dim dbcmdASPSessionSettings As New OleDbDataAdapter()
        Dim dbcmdASPLimitsSettings As New OleDbDataAdapter()
        Dim dbcmdASPCacheSettings As New OleDbDataAdapter()
        Dim dbcmdASPComPlusSettings As New OleDbDataAdapter()
        ' These four element references are typed As Object, so every GetAttributeValue call made
        ' on them is resolved at run time. If GetChildElement returns Nothing for a child, the
        ' next late-bound call on it throws a NullReferenceException, and the Catch block turns
        ' that into a False result.
        Dim objVirDir As Object = Nothing
        Dim objLimits As Object = Nothing
        Dim objCache As Object = Nothing
        Dim objComPlus As Object = Nothing
        ' isSuccessfull is the only value the call returns. It is read only after the Finally
        ' block has released every command and adapter and cleared _section, so cleanup is
        ' complete before the caller sees the result.
        Dim isSuccessfull As Boolean
        isSuccessfull = False

        ' Everything that can fail sits inside this Try: the implicit conversion of objCn, each
        ' attribute read and each ExecuteNonQuery. If objCn is Nothing, the conversion gives a
        ' command with no connection, and the first ExecuteNonQuery throws
        ' InvalidOperationException before any row is written.
        Try

            ' These locals are declared inside the Try, so neither Catch nor Finally can see them.
            ' Each one holds a single attribute value only until it is bound. The Boolean flags
            ' start as False and appServiceFlags starts at 0 until the COM+ group assigns them.
            Dim asExceptionCatchEnable, asCalcLineNumber As String
            Dim asTimeout, asSessionEnable, asAllowKeepSessionIdSecure As String
            Dim asQueueTimeout As String, asMaxRequestEntiyAllowed As String, aslQueueConnTestTime As String
            Dim asRequestQueueMax As String
            Dim asBufferingLimit As String, aseXecInMTA As String, asTrackThreadingModel As String
            Dim appAllowDebugging As String, logErrorRequests As String, errorsToNTLog As String, sessionMax As String
            Dim appAllowClientDebug As String, asScriptTimeout As String, asProcessorThreadMax As String
            Dim asHitCache As String, asScriptFileCache As String, asScriptEngineCacheMax As String
            Dim sxsName As String, partitionId As String, asCodePage As String, asBufferingOn As String
            Dim asEnableChunkedEncoding As String, asEnableAspHtmlFallback As String, asLCID As String
            Dim asScriptLanguage As String, appServiceFlags As Long, useSxs As Boolean, useTracker As Boolean
            Dim useServicePartition As Boolean, asDiskTemplateCacheDirs As String, asEnableTypelibCache As String
            Dim runOnEndAnonymously As String, scriptErrorMessage As String
            Dim scriptErrorSentToBrowser As String, asEnableParentPaths As String
            Dim asEnableApplicationRestart As String

            ' The three modes are tested in this order for all six groups. If both
            ' _isVirDirCollection and _isApplicationCollection are set, the virtual-directory
            ' tables win. With neither set, the row goes to the site-level table, keyed by
            ' _webSiteName instead of a directory path.
            If _isVirDirCollection Then
                ' OleDb ignores the names given to Parameters.Add and fills the "?" markers
                ' strictly in the order the parameters are added. Every INSERT here therefore
                ' depends on its column list, its marker count and the order of its Add calls
                ' staying in step. The virtual-directory and application forms of this statement
                ' take twelve markers with four key columns. The site form takes eleven with
                ' three.
                dbcmdASPBehaviorSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblVirASPBehaviorSettings] ([Server name],[Directory Path],[Directory Name],[Site Index],[Code Page],[Enable Buffering],[Enable Chunked Encoding],[Enable HTML Fallback],[Enable Parent Paths],[Locale ID],[Restart On Config Change],[Script Language]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
                ' The same four class fields supply the key columns in every directory-level
                ' group, so all six rows written for one virtual directory carry identical Server
                ' name, Directory Path, Directory Name and Site Index values.
                dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                ' The parameter name and the source-column name are labels only. With positional
                ' binding the name is ignored, and a source column matters only when an adapter
                ' runs Update, which this method never does.
                dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                ' Site Index is the fourth marker in both directory forms and the third in the
                ' site form. In all three forms the value columns start right after it.
                dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection Then
                ' The application table stores _virDirectoryName in its [Application Name] column;
                ' the virtual-directory form puts the same field in [Directory Name].
                dbcmdASPBehaviorSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationASPBehaviorSettings] ([Server name],[Directory Path],[Application Name],[Site Index],[Code Page],[Enable Buffering],[Enable Chunked Encoding],[Enable HTML Fallback],[Enable Parent Paths],[Locale ID],[Restart On Config Change],[Script Language]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
                ' Both the application form and the virtual-directory form take their keys from
                ' _virDirectoryPath, _virDirectoryName and _webSiteId. Only the target table and
                ' the third column name differ, so both modes need those fields set before the
                ' call.
                dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                ' The site form is used when both mode flags are False. This branch never reads
                ' _virDirectoryPath or _virDirectoryName, so values left in them from earlier work
                ' have no effect on site rows.
                dbcmdASPBehaviorSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblASPBehaviorSettings] ([Server name],[Web Site Name] ,[Site Index],[Code Page],[Enable Buffering],[Enable Chunked Encoding],[Enable HTML Fallback],[Enable Parent Paths],[Locale ID],[Restart On Config Change],[Script Language]) VALUES (?,?,?,?,?,?,?,?,?,?,?)", objCn)
                dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                ' _webSiteName is read only in the site branches of the six groups. Directory and
                ' application rows carry no site name, only the Site Index.
                dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If
            ' Behaviour values are read from attributes of _section itself. They are bound in
            ' column order, from [Code Page] to [Script Language].
            asCodePage = _section.GetAttributeValue("codePage")
            ' If _section is Nothing, as it is after any earlier call unless it was assigned
            ' again, this first read throws before any INSERT runs. The call then returns False
            ' with no rows written. Each read and its Add form a pair that must move together and
            ' stay in column order.
            dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Code Page", OleDbType.VarChar, 1024, "Code Page").Value = asCodePage
            asBufferingOn = _section.GetAttributeValue("bufferingOn")
            dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Enable Buffering", OleDbType.VarChar, 1024, "Enable Buffering").Value = asBufferingOn
            asEnableChunkedEncoding = _section.GetAttributeValue("enableChunkedEncoding")
            dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Enable Chunked Encoding", OleDbType.VarChar, 1024, "Enable Chunked Encoding").Value = asEnableChunkedEncoding
            asEnableAspHtmlFallback = _section.GetAttributeValue("enableAspHtmlFallback")
            dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Enable HTML Fallback", OleDbType.VarChar, 1024, "Enable HTML Fallback").Value = asEnableAspHtmlFallback
            asEnableParentPaths = _section.GetAttributeValue("enableParentPaths")
            dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Enable Parent Paths", OleDbType.VarChar, 1024, "Enable Parent Paths").Value = asEnableParentPaths
            ' The locale ID is turned into a String only by the assignment to asLCID. No range or
            ' format check is applied before it is bound, and the code page is handled the same
            ' way.
            asLCID = _section.GetAttributeValue("lcid")
            dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Locale ID", OleDbType.VarChar, 1024, "Locale ID").Value = asLCID
            asEnableApplicationRestart = _section.GetAttributeValue("enableApplicationRestart")
            dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Restart On Config Change", OleDbType.VarChar, 1024, "Restart On Config Change").Value = asEnableApplicationRestart
            asScriptLanguage = _section.GetAttributeValue("scriptLanguage")
            dbcmdASPBehaviorSettings.InsertCommand.Parameters.Add("@Script Language", OleDbType.VarChar, 1024, "Script Language").Value = asScriptLanguage
            ' Each group is executed as soon as its parameters are bound. If a later group fails,
            ' the rows already inserted by this call stay written. This method does not remove
            ' them and still returns False.
            dbcmdASPBehaviorSettings.InsertCommand.ExecuteNonQuery()

            ' The mode flags are read again at every group. All six rows land in tables of the
            ' same mode only as long as _isVirDirCollection and _isApplicationCollection keep
            ' their values during the call.
            If _isVirDirCollection Then

                ' This form takes thirteen markers, four for the keys and nine for the debugging
                ' values. The site form below drops to twelve.
                dbcmdASPDebuggingSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblVirASPDebuggingSettings] ([Server name],[Directory Path],[Directory Name],[Site Index],[Calculate Line Numbers], [Catch COM Component Exceptions],[Enable Client-side Debugging],[Enable Log Error Requests],[Enable Server-side Debugging],[Log Errors to NT Log],[Run On End Functions Anonymously],[Script Error Message],[Send Errors To Browser]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
                dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection Then

                dbcmdASPDebuggingSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationASPDebuggingSettings] ([Server name],[Directory Path],[Application Name],[Site Index],[Calculate Line Numbers], [Catch COM Component Exceptions],[Enable Client-side Debugging],[Enable Log Error Requests],[Enable Server-side Debugging],[Log Errors to NT Log],[Run On End Functions Anonymously],[Script Error Message],[Send Errors To Browser]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
                dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else

                ' The site-level forms have one column and one marker fewer than the directory
                ' forms, because [Web Site Name] takes the place of both [Directory Path] and the
                ' name column.
                dbcmdASPDebuggingSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblASPDebuggingSettings] ([Server name],[Web Site Name] ,[Site Index],[Calculate Line Numbers], [Catch COM Component Exceptions],[Enable Client-side Debugging],[Enable Log Error Requests],[Enable Server-side Debugging],[Log Errors to NT Log],[Run On End Functions Anonymously],[Script Error Message],[Send Errors To Browser]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
                dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            ' Debugging values also come straight from _section. The nine values are bound in
            ' column order, from [Calculate Line Numbers] to [Send Errors To Browser].
            asCalcLineNumber = _section.GetAttributeValue("calcLineNumber")
            ' calcLineNumber is read first because [Calculate Line Numbers] is the first value
            ' column after the keys in all three debugging statements.
            dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Calculate Line Numbers", OleDbType.VarChar, 1024, "Calculate Line Numbers").Value = asCalcLineNumber
            asExceptionCatchEnable = _section.GetAttributeValue("exceptionCatchEnable")
            dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Catch COM Component Exceptions", OleDbType.VarChar, 1024, "Catch COM Component Exceptions").Value = asExceptionCatchEnable
            appAllowClientDebug = _section.GetAttributeValue("appAllowClientDebug")
            ' appAllowClientDebug feeds the client-side column, and appAllowDebugging feeds the
            ' server-side column two parameters later. Both are VarChar, so swapping their Add
            ' calls would store each value in the other's column without raising any error.
            dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Enable Client-side Debugging", OleDbType.VarChar, 1024, "Enable Client-side Debugging").Value = appAllowClientDebug
            logErrorRequests = _section.GetAttributeValue("logErrorRequests")
            dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Enable Log Error Requests", OleDbType.VarChar, 1024, "Enable Log Error Requests").Value = logErrorRequests
            appAllowDebugging = _section.GetAttributeValue("appAllowDebugging")
            dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Enable Server-side Debugging", OleDbType.VarChar, 1024, "Enable Server-side Debugging").Value = appAllowDebugging
            errorsToNTLog = _section.GetAttributeValue("errorsToNTLog")
            dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Log Errors to NT Log", OleDbType.VarChar, 1024, "Log Errors to NT Log").Value = errorsToNTLog
            runOnEndAnonymously = _section.GetAttributeValue("runOnEndAnonymously")
            dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Run On End Functions Anonymously", OleDbType.VarChar, 1024, "Run On End Functions Anonymously").Value = runOnEndAnonymously
            scriptErrorMessage = _section.GetAttributeValue("scriptErrorMessage")
            dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Script Error Message", OleDbType.VarChar, 1024, "Script Error Message").Value = scriptErrorMessage
            scriptErrorSentToBrowser = _section.GetAttributeValue("scriptErrorSentToBrowser")
            dbcmdASPDebuggingSettings.InsertCommand.Parameters.Add("@Send Errors To Browser", OleDbType.VarChar, 1024, "Send Errors To Browser").Value = scriptErrorSentToBrowser
            ' The debugging row is written before the session child is looked up. A missing
            ' session element therefore stops the call with the behaviour and debugging rows
            ' already in place.
            dbcmdASPDebuggingSettings.InsertCommand.ExecuteNonQuery()

            If _isVirDirCollection Then

                ' Eight markers here: four keys and four session values. The site form below takes
                ' seven.
                dbcmdASPSessionSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblVirASPSessionSettings] ([Server name],[Directory Path],[Directory Name] ,[Site Index],[New ID On Secure Connection],[Enable Session State],[Maximum Sessions],[Time-out]) VALUES (?,?,?,?,?,?,?,?)", objCn)
                dbcmdASPSessionSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPSessionSettings.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                dbcmdASPSessionSettings.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                dbcmdASPSessionSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection Then

                dbcmdASPSessionSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationASPSessionSettings] ([Server name],[Directory Path],[Application Name] ,[Site Index],[New ID On Secure Connection],[Enable Session State],[Maximum Sessions],[Time-out]) VALUES (?,?,?,?,?,?,?,?)", objCn)
                dbcmdASPSessionSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPSessionSettings.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                dbcmdASPSessionSettings.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                dbcmdASPSessionSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else

                dbcmdASPSessionSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblASPSessionSettings] ([Server name],[Web Site Name] ,[Site Index],[New ID On Secure Connection],[Enable Session State],[Maximum Sessions],[Time-out]) VALUES (?,?,?,?,?,?,?)", objCn)
                dbcmdASPSessionSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPSessionSettings.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                dbcmdASPSessionSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If
            ' Session values come from the "session" child element. [New ID On Secure Connection]
            ' is filled from KeepSessionIdSecure.
            objVirDir = _section.GetChildElement("session")
            ' objVirDir is reused here to hold the session child element. It has no other use in
            ' the method, and the Finally block drops it along with the other three element
            ' references.
            asAllowKeepSessionIdSecure = objVirDir.GetAttributeValue("KeepSessionIdSecure")
            dbcmdASPSessionSettings.InsertCommand.Parameters.Add("@New ID On Secure Connection", OleDbType.VarChar, 1024, "New ID On Secure Connection").Value = asAllowKeepSessionIdSecure
            asSessionEnable = objVirDir.GetAttributeValue("allowSessionState")
            dbcmdASPSessionSettings.InsertCommand.Parameters.Add("@Enable Session State", OleDbType.VarChar, 1024, "Enable Session State").Value = asSessionEnable
            ' Max is assigned without ToString, so if GetAttributeValue returns Nothing the String
            ' also becomes Nothing instead of throwing. Timeout, two statements below, goes
            ' through a late-bound ToString and would throw on Nothing.
            sessionMax = objVirDir.GetAttributeValue("Max")
            dbcmdASPSessionSettings.InsertCommand.Parameters.Add("@Maximum Sessions", OleDbType.VarChar, 1024, "Maximum Sessions").Value = sessionMax
            ' Some values are converted with ToString before binding, and others are assigned
            ' straight to a String variable. Both end up in a VarChar parameter declared with size
            ' 1024.
            asTimeout = objVirDir.GetAttributeValue("Timeout").ToString
            dbcmdASPSessionSettings.InsertCommand.Parameters.Add("@Time-out", OleDbType.VarChar, 1024, "Time-out").Value = asTimeout
            ' Once this statement returns, three rows exist for the current key. The limits group
            ' that follows reads from a different child element, Limits.
            dbcmdASPSessionSettings.InsertCommand.ExecuteNonQuery()

            If _isVirDirCollection Then
                ' Eleven markers: four keys and the seven Limits values. The site form takes ten.
                dbcmdASPLimitsSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblVirASPLimitsSettings] ([Server name],[Directory Path],[Directory Name] ,[Site Index],[Client Connection Test Interval],[Maximum Requesting Entity Body Limit],[Queue Length],[Request Queue Time-out],[Response Buffering Limit],[Script Time-out],[Threads Per Processor Limit]) VALUES (?,?,?,?,?,?,?,?,?,?,?)", objCn)
                dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection Then
                dbcmdASPLimitsSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationASPLimitsSettings] ([Server name],[Directory Path],[Application Name] ,[Site Index],[Client Connection Test Interval],[Maximum Requesting Entity Body Limit],[Queue Length],[Request Queue Time-out],[Response Buffering Limit],[Script Time-out],[Threads Per Processor Limit]) VALUES (?,?,?,?,?,?,?,?,?,?,?)", objCn)
                dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                dbcmdASPLimitsSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblASPLimitsSettings] ([Server name],[Web Site Name] ,[Site Index],[Client Connection Test Interval],[Maximum Requesting Entity Body Limit],[Queue Length],[Request Queue Time-out],[Response Buffering Limit],[Script Time-out],[Threads Per Processor Limit]) VALUES (?,?,?,?,?,?,?,?,?,?)", objCn)
                dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            ' The seven attributes of the "Limits" child are added in the order of the column
            ' list: connection test interval, entity body limit, queue length, queue time-out,
            ' buffering limit, script time-out and threads per processor.
            objLimits = _section.GetChildElement("Limits")
            aslQueueConnTestTime = objLimits.GetAttributeValue("QueueConnectionTestTime").ToString
            dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Client Connection Test Interval", OleDbType.VarChar, 1024, "Client Connection Test Interval").Value = aslQueueConnTestTime
            asMaxRequestEntiyAllowed = objLimits.GetAttributeValue("MaxRequestEntityAllowed").ToString
            dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Maximum Requesting Entity Body Limit", OleDbType.VarChar, 1024, "Maximum Requesting Entity Body Limit").Value = asMaxRequestEntiyAllowed
            asRequestQueueMax = objLimits.GetAttributeValue("RequestQueueMax").ToString
            dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Queue Length", OleDbType.VarChar, 1024, "Queue Length").Value = asRequestQueueMax
            asQueueTimeout = objLimits.GetAttributeValue("QueueTimeout").ToString
            dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Request Queue Time-out", OleDbType.VarChar, 1024, "Request Queue Time-out").Value = asQueueTimeout
            asBufferingLimit = objLimits.GetAttributeValue("BufferingLimit").ToString
            dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Response Buffering Limit", OleDbType.VarChar, 1024, "Response Buffering Limit").Value = asBufferingLimit
            asScriptTimeout = objLimits.GetAttributeValue("ScriptTimeout").ToString
            dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Script Time-out", OleDbType.VarChar, 1024, "Script Time-out").Value = asScriptTimeout
            ' ProcessorThreadMax is the only Limits attribute assigned without ToString. A Nothing
            ' result therefore passes through as a Nothing String here instead of throwing, as
            ' with Max in the session group.
            asProcessorThreadMax = objLimits.GetAttributeValue("ProcessorThreadMax")
            dbcmdASPLimitsSettings.InsertCommand.Parameters.Add("@Threads Per Processor Limit", OleDbType.VarChar, 1024, "Threads Per Processor Limit").Value = asProcessorThreadMax
            ' If any Limits read fails, for example because the Limits child is missing, the call
            ' stops before this statement. The behaviour, debugging and session rows are then
            ' written, and there are no limits, cache or COM+ rows.
            dbcmdASPLimitsSettings.InsertCommand.ExecuteNonQuery()

            If _isVirDirCollection Then
                ' Nine markers: four keys and five cache values. The site form takes eight.
                dbcmdASPCacheSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblVirASPCacheSettings] ([Server name],[Directory Path],[Directory Name],[Site Index],[Cache Directory Path],[Enable Type Library Caching],[Maximum Disk Cached Files],[Maximum Memory Cached Files],[Maximum Script Engines Cached]) VALUES (?,?,?,?,?,?,?,?,?)", objCn)
                dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection Then
                dbcmdASPCacheSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationASPCacheSettings] ([Server name],[Directory Path],[Application Name],[Site Index],[Cache Directory Path],[Enable Type Library Caching],[Maximum Disk Cached Files],[Maximum Memory Cached Files],[Maximum Script Engines Cached]) VALUES (?,?,?,?,?,?,?,?,?)", objCn)
                dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                dbcmdASPCacheSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblASPCacheSettings] ([Server name],[Web Site Name],[Site Index],[Cache Directory Path],[Enable Type Library Caching],[Maximum Disk Cached Files],[Maximum Memory Cached Files],[Maximum Script Engines Cached]) VALUES (?,?,?,?,?,?,?,?)", objCn)
                dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            ' objCache holds the Cache child. All five reads from it use ToString, so any
            ' attribute that comes back as Nothing throws, and neither this row nor the COM+ row
            ' is written.
            objCache = _section.GetChildElement("Cache")
            asDiskTemplateCacheDirs = objCache.GetAttributeValue("DiskTemplateCacheDirectory").ToString
            dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Cache Directory Path", OleDbType.VarChar, 1024, "Cache Directory Path").Value = asDiskTemplateCacheDirs
            asEnableTypelibCache = objCache.GetAttributeValue("EnableTypelibCache").ToString
            dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Enable Type Library Caching", OleDbType.VarChar, 1024, "Enable Type Library Caching").Value = asEnableTypelibCache
            ' asHitCache holds MaxDiskTemplateCacheFiles and feeds [Maximum Disk Cached Files].
            ' ScriptFileCacheSize then feeds [Maximum Memory Cached Files].
            asHitCache = objCache.GetAttributeValue("MaxDiskTemplateCacheFiles").ToString
            dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Maximum Disk Cached Files", OleDbType.VarChar, 1024, "Maximum Disk Cached Files").Value = asHitCache
            asScriptFileCache = objCache.GetAttributeValue("ScriptFileCacheSize").ToString
            dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Maximum Memory Cached Files", OleDbType.VarChar, 1024, "Maximum Memory Cached Files").Value = asScriptFileCache
            asScriptEngineCacheMax = objCache.GetAttributeValue("ScriptEngineCacheMax").ToString
            dbcmdASPCacheSettings.InsertCommand.Parameters.Add("@Maximum Script Engines Cached", OleDbType.VarChar, 1024, "Maximum Script Engines Cached").Value = asScriptEngineCacheMax
            dbcmdASPCacheSettings.InsertCommand.ExecuteNonQuery()

            If _isVirDirCollection Then
                ' Eleven markers: four keys, then the two flags derived from AppServiceFlags, then
                ' four attributes, then the last derived flag, [Use Partition].
                dbcmdASPComPlusSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblVirASPComPlusSettings] ([Server name],[Directory Path],[Directory Name],[Site Index],[Enable Side by Side Component],[Enable Tracker],[Execute In MTA],[Honor Component Threading Model], [Partition ID],[Side by side Component],[Use Partition]) VALUES (?,?,?,?,?,?,?,?,?,?,?)", objCn)
                dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection Then
                dbcmdASPComPlusSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationASPComPlusSettings] ([Server name],[Directory Path],[Application Name],[Site Index],[Enable Side by Side Component],[Enable Tracker],[Execute In MTA],[Honor Component Threading Model], [Partition ID],[Side by side Component],[Use Partition]) VALUES (?,?,?,?,?,?,?,?,?,?,?)", objCn)
                dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                dbcmdASPComPlusSettings.InsertCommand = New OleDbCommand("INSERT INTO [tblASPComPlusSettings] ([Server name],[Web Site Name],[Site Index],[Enable Side by Side Component],[Enable Tracker],[Execute In MTA],[Honor Component Threading Model], [Partition ID],[Side by side Component],[Use Partition]) VALUES (?,?,?,?,?,?,?,?,?,?)", objCn)
                dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            ' COM+ values come from the "ComPlus" child element. [Enable Side by Side Component],
            ' [Enable Tracker] and [Use Partition] are derived from AppServiceFlags rather than
            ' read as attributes of their own.
            objComPlus = _section.GetChildElement("ComPlus")
            ' AppServiceFlags is read as a bit mask and split into three flags: 1 sets useTracker,
            ' 2 sets useSxs and 4 sets useServicePartition. For example, 5 (1 + 4) gives tracker
            ' True, side by side False and partition True, and 0 clears all three. The value goes
            ' through an implicit conversion to Long, so an attribute that cannot be converted
            ' throws and no COM+ row is written.
            appServiceFlags = objComPlus.GetAttributeValue("AppServiceFlags")
            ' Only the lowest three bits are tested. A value of 8 clears all three flags, and 15
            ' sets all three just as 7 does. Each line assigns in both branches, so every flag is
            ' set explicitly whether its bit is 1 or 0.
            If (appServiceFlags And 1) = 1 Then useTracker = True Else useTracker = False
            ' For 6 (2 + 4), useTracker is False while useSxs and useServicePartition are both
            ' True.
            If (appServiceFlags And 2) = 2 Then useSxs = True Else useSxs = False
            If (appServiceFlags And 4) = 4 Then useServicePartition = True Else useServicePartition = False
            ' Side by side is added before tracker, the reverse of the order they are computed in,
            ' because the column list names [Enable Side by Side Component] before [Enable
            ' Tracker] and binding is by position.
            dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Enable Side by Side Component", OleDbType.VarChar, 1024, "Enable Side by Side Component").Value = useSxs
            dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Enable Tracker", OleDbType.VarChar, 1024, "Enable Tracker").Value = useTracker
            ' executeInMta is read only after the two flags are added, which keeps the
            ' read-then-Add pairs in the order of the column list.
            aseXecInMTA = objComPlus.GetAttributeValue("executeInMta").ToString
            dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Execute In MTA", OleDbType.VarChar, 1024, "Execute In MTA").Value = aseXecInMTA
            asTrackThreadingModel = objComPlus.GetAttributeValue("trackThreadingModel").ToString
            dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Honor Component Threading Model", OleDbType.VarChar, 1024, "Honor Component Threading Model").Value = asTrackThreadingModel
            ' partitionId and sxsName are stored as read, while [Use Partition] and [Enable Side
            ' by Side Component] come from the flag bits. Nothing checks that a stored partition
            ' ID matches the partition bit.
            partitionId = objComPlus.GetAttributeValue("partitionId").ToString
            dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Partition ID", OleDbType.VarChar, 1024, "Partition ID").Value = partitionId
            sxsName = objComPlus.GetAttributeValue("sxsName").ToString
            dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Side by side Component", OleDbType.VarChar, 1024, "Side by side Component").Value = sxsName
            ' [Use Partition] is the last column in every COM+ INSERT, so useServicePartition must
            ' stay the last parameter added, even though it is computed together with the other
            ' two flags.
            dbcmdASPComPlusSettings.InsertCommand.Parameters.Add("@Use Partition", OleDbType.VarChar, 1024, "Use Partition").Value = useServicePartition
            ' This is the last of the six inserts. Once it returns, all six rows for the current
            ' key have been written through objCn.
            dbcmdASPComPlusSettings.InsertCommand.ExecuteNonQuery()

            ' This line is reached only when all six inserts have run. Any earlier exception
            ' leaves isSuccessfull False.
            isSuccessfull = True
        Catch ex As Exception
            ' Only the exception message is logged, with "DataCollector" and this method's name as
            ' context. The stack trace is not recorded and the exception is not rethrown, so the
            ' caller sees only the False result.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            ' This Catch handles every Exception type, including an InvalidCastException from an
            ' objCn of the wrong type and any OleDbException from the provider. The Finally block
            ' still runs afterwards.
            isSuccessfull = False
        Finally

            ' An InsertCommand is still Nothing when the exception came before its group was
            ' reached, so each one is checked before Dispose.
            If Not dbcmdASPBehaviorSettings.InsertCommand Is Nothing Then
                ' Disposing an OleDbCommand leaves its connection open, so objCn stays usable by
                ' the caller after every command here has been released.
                dbcmdASPBehaviorSettings.InsertCommand.Dispose()
                dbcmdASPBehaviorSettings.InsertCommand = Nothing
            End If

            ' The adapters are created with New where they are declared, so this check always
            ' passes. The command is disposed and cleared first so the adapter does not keep a
            ' disposed command.
            If Not dbcmdASPBehaviorSettings Is Nothing Then
                ' The command is released before its adapter because the command holds the
                ' connection. The same command-then-adapter pair repeats for the other five
                ' groups, in the order the groups run.
                dbcmdASPBehaviorSettings.Dispose()
                dbcmdASPBehaviorSettings = Nothing
            End If

            If Not dbcmdASPDebuggingSettings.InsertCommand Is Nothing Then
                dbcmdASPDebuggingSettings.InsertCommand.Dispose()
                dbcmdASPDebuggingSettings.InsertCommand = Nothing
            End If

            If Not dbcmdASPDebuggingSettings Is Nothing Then
                dbcmdASPDebuggingSettings.Dispose()
                dbcmdASPDebuggingSettings = Nothing
            End If

            ' For example, when the session child read fails, the behaviour, debugging and session
            ' commands all exist and are disposed, because the session command was built before
            ' that read. The limits, cache and COM+ commands are still Nothing and are skipped.
            If Not dbcmdASPSessionSettings.InsertCommand Is Nothing Then
                dbcmdASPSessionSettings.InsertCommand.Dispose()
                dbcmdASPSessionSettings.InsertCommand = Nothing
            End If

            If Not dbcmdASPSessionSettings Is Nothing Then
                dbcmdASPSessionSettings.Dispose()
                dbcmdASPSessionSettings = Nothing
            End If

            If Not dbcmdASPLimitsSettings.InsertCommand Is Nothing Then
                dbcmdASPLimitsSettings.InsertCommand.Dispose()
                dbcmdASPLimitsSettings.InsertCommand = Nothing
            End If

            If Not dbcmdASPLimitsSettings Is Nothing Then
                dbcmdASPLimitsSettings.Dispose()
                dbcmdASPLimitsSettings = Nothing
            End If

            If Not dbcmdASPCacheSettings.InsertCommand Is Nothing Then
                dbcmdASPCacheSettings.InsertCommand.Dispose()
                dbcmdASPCacheSettings.InsertCommand = Nothing
            End If

            If Not dbcmdASPCacheSettings Is Nothing Then
                dbcmdASPCacheSettings.Dispose()
                dbcmdASPCacheSettings = Nothing
            End If

            ' The COM+ command exists whenever execution reached the COM+ mode check, even if the
            ' AppServiceFlags conversion threw afterwards, so it is disposed in that case too.
            If Not dbcmdASPComPlusSettings.InsertCommand Is Nothing Then
                dbcmdASPComPlusSettings.InsertCommand.Dispose()
                dbcmdASPComPlusSettings.InsertCommand = Nothing
            End If

            If Not dbcmdASPComPlusSettings Is Nothing Then
                dbcmdASPComPlusSettings.Dispose()
                dbcmdASPComPlusSettings = Nothing
            End If

            ' The four element references are cleared here so that both exit paths release them.
            ' They are dropped, not disposed.
            objVirDir = Nothing
            objLimits = Nothing
            objCache = Nothing
            objComPlus = Nothing
            ' _section is cleared whether the call succeeds or fails, so each call consumes the
            ' section. The caller must assign the next one before calling again.
            _section = Nothing
        End Try
        ' The return comes after End Try, so it gives either the True set in the Try or the False
        ' set in the Catch. Nothing in the Finally block changes it.
        Return isSuccessfull
    End Function

#End Region

End Class
