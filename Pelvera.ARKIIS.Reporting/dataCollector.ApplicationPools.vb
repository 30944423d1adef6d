' Reads the settings of one application pool from a late-bound configuration element and writes
' them as rows into seven report tables over the supplied OLE DB connection.
' getApplicationPoolProperties builds one parameterized INSERT per table. It takes values from the
' pool element, its cpu, processModel, failure and recycling children, and the periodicRestart and
' schedule elements under recycling. Every row is keyed by the class field _servername and the
' pool's name, so the tables line up on those two columns. Inserts run in a fixed order and stop
' at the first exception, which is logged and turns the result into False; commands and adapters
' are disposed in Finally either way.
Partial Public Class dataCollector

    ''' <summary>
    ''' Returns True only when every insert, including at least one periodic-restart row, completes
    ''' without an exception. applicationObject is typed Object, so each member access on it and on
    ''' its children is late-bound and resolved at run time; a member or value that doesn't fit
    ''' surfaces as an exception caught below. objCn is handed to each OleDbCommand as its
    ''' connection and must already be open, because ExecuteNonQuery is called without opening it
    ''' here.
    ''' </summary>
    Public Function getApplicationPoolProperties(ByVal applicationObject As Object, objCn As Object) As Boolean

        ' The adapters serve only as holders for their InsertCommand; no Fill or Update is called
        ' on them, and Finally disposes each command and then its adapter.
        Dim adapterAppPool As New OleDb.OleDbDataAdapter
        Dim adapterCPUSettings As New OleDb.OleDbDataAdapter, cpuObject As Object
        Dim applicatonPoolName As String
        Dim dataAdapterProcessOrphaing As New OleDb.OleDbDataAdapter, processOrpahingObject As Object, processOrphaningEnabled As String, processOrphaningExe As String
        Dim processOrphaningParams As String, rapidFailProtectEnabled As String
        Dim adapterProcessModel As New OleDb.OleDbDataAdapter, processModelObject As Object, processOrphaningUserCredentials As String = "", processOrphaningIdentity As String
        Dim dataAdapterRapidFailProtection As New OleDb.OleDbDataAdapter, rapidFailProtectionObject As Object, shutdownExe As String, shutdownExeParams As String
        Dim dataAdapterRecycle As New OleDb.OleDbDataAdapter, recyclingObject As Object, disableOverlaped As String, disableRecycleForConfigChanges As String
        ' recycleEventValue holds the logEventOnRecycle bit mask, and each of the eight Booleans
        ' declared here and below receives one bit of it.
        Dim dataAdapterRecycleEvent As New OleDb.OleDbDataAdapter, recycleEventValue As Long, recyclEventLogConfigChanged As Boolean, recyclEventLogIsapiUnhealthy As Boolean
        Dim recyclEventLogManualRecycle As Boolean, recyclEventLogPrivateMemoryLimit As Boolean, recyclEventLogRegularTimeIntervel As Boolean
        Dim recyclEventLogRequestCountLimit As Boolean, recyclEventLogSpecificTime As Boolean, recyclEventLogVirtualMemoryLimit As Boolean
        Dim dataAdapterPeriodicRestart As New OleDb.OleDbDataAdapter, dateValue As Object, periodicObject As Object, memoryPeriodicLimit As String, reqcount As String
        Dim value As String

        ' success stays False unless the Try block reaches its final assignment.
        Dim success As Boolean = False


        Try

            ' The pool name read here is reused as the second key column in every table written
            ' below.
            applicatonPoolName = applicationObject.RawAttributes.Item("name")
            ' OLE DB binds ? placeholders by position, not by name, so the Parameters.Add calls
            ' must follow the column order of the INSERT list. The "@..." names and source-column
            ' strings play no part in binding, and reordering either side silently puts values
            ' into the wrong columns.
            adapterAppPool.InsertCommand = New OleDb.OleDbCommand("INSERT INTO tblAppPoolGeneral([Server name],[Application Pool Name],[DOT NET Framework Version],[Enable 32-Bit Applications],[Managed Pipeline Mode],[Queue Length],[Start Automatically]) VALUES (?,?,?,?,?,?,?)", objCn)
            adapterAppPool.InsertCommand.Parameters.Add("@Server name", Data.OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
            adapterAppPool.InsertCommand.Parameters.Add("@Application Pool Name", Data.OleDb.OleDbType.VarChar, 1024, "Application Pool Name").Value = applicatonPoolName
            ' The framework version, 32-bit flag, queue length and autoStart values are stored as
            ' read, with no mapping.
            Dim frameWorkVersion As String = applicationObject.RawAttributes.Item("managedRuntimeVersion")
            Dim enbl32BitAppOnWin64 As String = applicationObject.RawAttributes.Item("enable32BitAppOnWin64")
            Dim managedPipeLineMode As String = applicationObject.RawAttributes.Item("managedPipelineMode")
            ' Only the exact text "1" maps to Classic. Any other value, including "0", an empty
            ' string or a missing attribute, is stored as Integrated.
            If managedPipeLineMode = "1" Then
                managedPipeLineMode = "Classic"
            Else
                managedPipeLineMode = "Integrated"
            End If
            Dim queueLenth As String = applicationObject.RawAttributes.Item("queueLength")
            Dim stAutomatic As String = applicationObject.RawAttributes.Item("autoStart")
            adapterAppPool.InsertCommand.Parameters.Add("@DOT NET Framework Version", Data.OleDb.OleDbType.VarChar, 1024, "DOT NET Framework Version").Value = frameWorkVersion
            adapterAppPool.InsertCommand.Parameters.Add("@Enable 32-Bit Applications", Data.OleDb.OleDbType.VarChar, 1024, "Enable 32-Bit Applications").Value = enbl32BitAppOnWin64
            adapterAppPool.InsertCommand.Parameters.Add("@Managed Pipeline Mode", Data.OleDb.OleDbType.VarChar, 1024, "Managed Pipeline Mode").Value = managedPipeLineMode
            adapterAppPool.InsertCommand.Parameters.Add("@Queue Length", Data.OleDb.OleDbType.VarChar, 1024, "Queue Length").Value = queueLenth
            adapterAppPool.InsertCommand.Parameters.Add("@Start Automatically", Data.OleDb.OleDbType.VarChar, 1024, "Start Automatically").Value = stAutomatic
            ' The insert runs at once on objCn. Rows written by earlier inserts stay in place if a
            ' later step throws, since no transaction is opened here.
            adapterAppPool.InsertCommand.ExecuteNonQuery()


            ' cpu is a child element of the pool; its values are read with GetAttributeValue,
            ' while the pool's own values above come from RawAttributes.
            cpuObject = applicationObject.GetChildElement("cpu")
            adapterCPUSettings.InsertCommand = New OleDb.OleDbCommand("INSERT INTO tblCPUSettings([Server name],[Application Pool Name],[Limit],[Limit Action],[Limit Interval (minutes)],[Processor Affinity Enabled],[Processor Affinity Mask]) VALUES (?,?,?,?,?,?,?)", objCn)
            adapterCPUSettings.InsertCommand.Parameters.Add("@Server name", Data.OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
            adapterCPUSettings.InsertCommand.Parameters.Add("@Application Pool Name", Data.OleDb.OleDbType.VarChar, 1024, "Application Pool Name").Value = applicatonPoolName

            Dim limit As String = cpuObject.GetAttributeValue("limit")
            Dim limitAction As String = cpuObject.GetAttributeValue("action")
            ' As with pipeline mode, only "1" becomes KillW3wp and every other value becomes
            ' NoAction.
            If limitAction = "1" Then
                limitAction = "KillW3wp"
            Else
                limitAction = "NoAction"
            End If

            ' resetInterval must unbox to a TimeSpan; a value of another type throws, and the
            ' method returns False. GetMinuteValue yields the Integer stored in the "(minutes)"
            ' column.
            Dim smpLimitInterval As Integer = GetMinuteValue(CType(cpuObject.GetAttributeValue("resetInterval"), TimeSpan))

            ' Both affinity values are stored exactly as the element returns them.
            Dim affinitized As String = cpuObject.GetAttributeValue("smpAffinitized")
            Dim affinity As String = cpuObject.GetAttributeValue("smpProcessorAffinityMask")

            adapterCPUSettings.InsertCommand.Parameters.Add("@Limit", Data.OleDb.OleDbType.VarChar, 1024, "Limit").Value = limit
            adapterCPUSettings.InsertCommand.Parameters.Add("@Limit Action", Data.OleDb.OleDbType.VarChar, 1024, "Limit Action").Value = limitAction
            ' The Integer is bound to a VarChar parameter, so the provider converts it to text
            ' when the row is written.
            adapterCPUSettings.InsertCommand.Parameters.Add("@Limit Interval (minutes)", Data.OleDb.OleDbType.VarChar, 1024, "Limit Interval (minutes)").Value = smpLimitInterval
            adapterCPUSettings.InsertCommand.Parameters.Add("@Processor Affinity Enabled", Data.OleDb.OleDbType.VarChar, 1024, "Processor Affinity Enabled").Value = affinitized
            adapterCPUSettings.InsertCommand.Parameters.Add("@Processor Affinity Mask", Data.OleDb.OleDbType.VarChar, 1024, "Processor Affinity Mask").Value = affinity
            adapterCPUSettings.InsertCommand.ExecuteNonQuery()
            ' processModel supplies the identity, idle, ping and time-limit settings for a third
            ' row keyed by the same server and pool name.
            processModelObject = applicationObject.GetChildElement("processModel")
            adapterProcessModel.InsertCommand = New OleDb.OleDbCommand("INSERT INTO tblProcessModelSettings([Server name],[Application Pool Name],[Identity],[Identity SpecificUser Credentials],[Idle Time-out (minutes)],[Load User Profile],[Maximum Worker Processes],[Ping Enabled],[Ping Maximum Response Time (seconds)],[Ping Period (seconds)],[Shutdown Time Limit (seconds)],[Startup Time Limit (seconds)]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
            adapterProcessModel.InsertCommand.Parameters.Add("@Server name", Data.OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
            adapterProcessModel.InsertCommand.Parameters.Add("@Application Pool Name", Data.OleDb.OleDbType.VarChar, 1024, "Application Pool Name").Value = applicatonPoolName

            ' The raw identityType value feeds only the Select Case below; the Identity column
            ' receives the mapped name, not the number.
            processOrphaningIdentity = processModelObject.GetAttributeValue("identityType")
            ' processOrphaningIdentity is a String compared against numbers, so the text is
            ' converted to a number for each case, and text that isn't numeric throws. A number
            ' outside 0 to 4 matches no case. The identity then keeps its initial empty string,
            ' and that empty string is what gets stored.
            Select Case processOrphaningIdentity
                Case 0
                    processOrphaningUserCredentials = "LocalSystem"
                Case 1
                    processOrphaningUserCredentials = "LocalService"
                Case 2
                    processOrphaningUserCredentials = "NetworkService"
                Case 3
                    processOrphaningUserCredentials = "SpecificUser"
                Case 4
                    processOrphaningUserCredentials = "ApplicationPoolIdentity"
            End Select
            ' userName is read and stored for every identity type, not only when identityType is 3
            ' (SpecificUser).
            Dim processOrphaningSpecificUser As String = processModelObject.GetAttributeValue("userName")
            ' The idle timeout goes through GetMinuteValue, while the ping and time-limit values
            ' below go through GetSecondValue, matching the units named in their destination
            ' columns. Each CType needs its attribute to be a TimeSpan.
            Dim idleTimeout As Integer = GetMinuteValue(CType(processModelObject.GetAttributeValue("idleTimeout"), TimeSpan))
            Dim enbUserRoloePofile As String = processModelObject.GetAttributeValue("loadUserProfile")
            Dim maxProcess As String = processModelObject.GetAttributeValue("maxProcesses")
            Dim pingingEnabled As String = processModelObject.GetAttributeValue("pingingEnabled")
            Dim pingResponseTime As Integer = GetSecondValue(CType(processModelObject.GetAttributeValue("pingResponseTime"), TimeSpan))
            Dim pingInterval As Integer = GetSecondValue(CType(processModelObject.GetAttributeValue("pingInterval"), TimeSpan))

            Dim shutDownTimelimit As Integer = GetSecondValue(CType(processModelObject.GetAttributeValue("shutdownTimeLimit"), TimeSpan))
            Dim startupTimeLimit As Integer = GetSecondValue(CType(processModelObject.GetAttributeValue("startupTimeLimit"), TimeSpan))

            ' The twelve parameters are added in the same order as the twelve columns of the
            ' INSERT above.
            adapterProcessModel.InsertCommand.Parameters.Add("@Identity", Data.OleDb.OleDbType.VarChar, 1024, "Identity").Value = processOrphaningUserCredentials
            adapterProcessModel.InsertCommand.Parameters.Add("@Identity SpecificUser Credentials", Data.OleDb.OleDbType.VarChar, 1024, "Identity SpecificUser Credentials").Value = processOrphaningSpecificUser
            adapterProcessModel.InsertCommand.Parameters.Add("@Idle Time-out (minutes)", Data.OleDb.OleDbType.VarChar, 1024, "Idle Time-out (minutes)").Value = idleTimeout
            adapterProcessModel.InsertCommand.Parameters.Add("@Load User Profile", Data.OleDb.OleDbType.VarChar, 1024, "Load User Profile").Value = enbUserRoloePofile
            adapterProcessModel.InsertCommand.Parameters.Add("@Maximum Worker Processes", Data.OleDb.OleDbType.VarChar, 1024, "Maximum Worker Processes").Value = maxProcess
            adapterProcessModel.InsertCommand.Parameters.Add("@Ping Enabled", Data.OleDb.OleDbType.VarChar, 1024, "Ping Enabled").Value = pingingEnabled
            adapterProcessModel.InsertCommand.Parameters.Add("@Ping Maximum Response Time (seconds)", Data.OleDb.OleDbType.VarChar, 1024, "Ping Maximum Response Time (seconds)").Value = pingResponseTime
            adapterProcessModel.InsertCommand.Parameters.Add("@Ping Period (seconds)", Data.OleDb.OleDbType.VarChar, 1024, "Ping Period (seconds)").Value = pingInterval
            adapterProcessModel.InsertCommand.Parameters.Add("@Shutdown Time Limit (seconds)", Data.OleDb.OleDbType.VarChar, 1024, "Shutdown Time Limit (seconds)").Value = shutDownTimelimit
            adapterProcessModel.InsertCommand.Parameters.Add("@Startup Time Limit (seconds)", Data.OleDb.OleDbType.VarChar, 1024, "Startup Time Limit (seconds)").Value = startupTimeLimit
            adapterProcessModel.InsertCommand.ExecuteNonQuery()


            ' The failure child feeds two tables: its orphan settings go into this row, and the
            ' same object is read again below for rapid-fail protection.
            processOrpahingObject = applicationObject.GetChildElement("failure")
            dataAdapterProcessOrphaing.InsertCommand = New OleDb.OleDbCommand("INSERT INTO tblProcessOrphaning([Server name],[Application Pool Name],[Enabled],[Executable],[Executable Parameters]) VALUES (?,?,?,?,?)", objCn)
            dataAdapterProcessOrphaing.InsertCommand.Parameters.Add("@Server name", Data.OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
            dataAdapterProcessOrphaing.InsertCommand.Parameters.Add("@Application Pool Name", Data.OleDb.OleDbType.VarChar, 1024, "Application Pool Name").Value = applicatonPoolName
            ' These three orphaning values are stored as the element returns them, with no
            ' mapping.
            processOrphaningEnabled = processOrpahingObject.GetAttributeValue("orphanWorkerProcess")
            processOrphaningExe = processOrpahingObject.GetAttributeValue("orphanActionExe")
            processOrphaningParams = processOrpahingObject.GetAttributeValue("orphanActionParams")
            dataAdapterProcessOrphaing.InsertCommand.Parameters.Add("@Enabled", Data.OleDb.OleDbType.VarChar, 1024, "Enabled").Value = processOrphaningEnabled
            dataAdapterProcessOrphaing.InsertCommand.Parameters.Add("@Executable", Data.OleDb.OleDbType.VarChar, 1024, "Executable").Value = processOrphaningExe
            dataAdapterProcessOrphaing.InsertCommand.Parameters.Add("@Executable Parameters", Data.OleDb.OleDbType.VarChar, 1024, "Executable Parameters").Value = processOrphaningParams
            dataAdapterProcessOrphaing.InsertCommand.ExecuteNonQuery()


            ' This row reuses processOrpahingObject, the failure element, rather than reading
            ' another child.
            dataAdapterRapidFailProtection.InsertCommand = New OleDb.OleDbCommand("INSERT INTO tblRapidFailProtection([Server name],[Application Pool Name],[Service Unavailable Response Type],[Enabled],[Failure Interval (minutes)],[Maximum Failures],[Shutdown Executable],[Shutdown Executable Parameters]) VALUES (?,?,?,?,?,?,?,?)", objCn)
            dataAdapterRapidFailProtection.InsertCommand.Parameters.Add("@Server name", Data.OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
            dataAdapterRapidFailProtection.InsertCommand.Parameters.Add("@Application Pool Name", Data.OleDb.OleDbType.VarChar, 1024, "Application Pool Name").Value = applicatonPoolName
            Dim serviceUnavailabileResponse As String = processOrpahingObject.GetAttributeValue("loadBalancerCapabilities")
            ' Only "1" becomes TcpLevel; any other value, including a missing one, is stored as
            ' HttpLevel.
            If serviceUnavailabileResponse = "1" Then
                serviceUnavailabileResponse = "TcpLevel"
            Else
                serviceUnavailabileResponse = "HttpLevel"
            End If
            rapidFailProtectEnabled = processOrpahingObject.GetAttributeValue("rapidFailProtection")
            ' rapidFailProtectionInterval must be a TimeSpan and is stored as minutes in the
            ' Failure Interval column.
            Dim rapidFailProtectInterVel As Integer = GetMinuteValue(CType(processOrpahingObject.GetAttributeValue("rapidFailProtectionInterval"), TimeSpan))

            Dim rapidFailProtectCrashCount As String = processOrpahingObject.GetAttributeValue("rapidFailProtectionMaxCrashes")
            shutdownExe = processOrpahingObject.GetAttributeValue("autoShutdownExe")
            shutdownExeParams = processOrpahingObject.GetAttributeValue("autoShutdownParams")

            dataAdapterRapidFailProtection.InsertCommand.Parameters.Add("@Service Unavailable Response Type", Data.OleDb.OleDbType.VarChar, 1024, "Service Unavailable Response Type").Value = serviceUnavailabileResponse
            dataAdapterRapidFailProtection.InsertCommand.Parameters.Add("@Enabled", Data.OleDb.OleDbType.VarChar, 1024, "Enabled").Value = rapidFailProtectEnabled
            dataAdapterRapidFailProtection.InsertCommand.Parameters.Add("@Failure Interval (minutes)", Data.OleDb.OleDbType.VarChar, 1024, "Failure Interval (minutes)").Value = rapidFailProtectInterVel
            dataAdapterRapidFailProtection.InsertCommand.Parameters.Add("@Maximum Failures", Data.OleDb.OleDbType.VarChar, 1024, "Maximum Failures").Value = rapidFailProtectCrashCount
            dataAdapterRapidFailProtection.InsertCommand.Parameters.Add("@Shutdown Executable", Data.OleDb.OleDbType.VarChar, 1024, "Shutdown Executable").Value = shutdownExe
            dataAdapterRapidFailProtection.InsertCommand.Parameters.Add("@Shutdown Executable Parameters", Data.OleDb.OleDbType.VarChar, 1024, "Shutdown Executable Parameters").Value = shutdownExeParams
            dataAdapterRapidFailProtection.InsertCommand.ExecuteNonQuery()

            ' The recycling element feeds three tables. It supplies the general recycle flags
            ' here, the event-log flags decoded from logEventOnRecycle, and the periodic-restart
            ' rows from its periodicRestart child.
            recyclingObject = applicationObject.GetChildElement("recycling")
            dataAdapterRecycle.InsertCommand = New OleDb.OleDbCommand("INSERT INTO tblRecycleGeneral([Server name],[Application Pool Name],[Disable Overlapped Recycle],[Disable Recycling for Configuration Changes]) VALUES (?,?,?,?)", objCn)
            dataAdapterRecycle.InsertCommand.Parameters.Add("@Server name", Data.OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
            dataAdapterRecycle.InsertCommand.Parameters.Add("@Application Pool Name", Data.OleDb.OleDbType.VarChar, 1024, "Application Pool Name").Value = applicatonPoolName

            ' Both flags are stored as the element returns them; no mapping is applied.
            disableOverlaped = recyclingObject.GetAttributeValue("disallowOverlappingRotation")
            disableRecycleForConfigChanges = recyclingObject.GetAttributeValue("disallowRotationOnConfigChange")

            dataAdapterRecycle.InsertCommand.Parameters.Add("@Disable Overlapped Recycle", Data.OleDb.OleDbType.VarChar, 1024, "Disable Overlapped Recycle").Value = disableOverlaped
            dataAdapterRecycle.InsertCommand.Parameters.Add("@Disable Recycling for Configuration Changes", Data.OleDb.OleDbType.VarChar, 1024, "Disable Recycling for Configuration Changes").Value = disableRecycleForConfigChanges
            dataAdapterRecycle.InsertCommand.ExecuteNonQuery()

            ' The late-bound value is converted to Long so the And tests below act as bit masks. A
            ' value that can't convert throws, and the method returns False.
            recycleEventValue = recyclingObject.GetAttributeValue("logEventOnRecycle")
            ' Each test checks one bit and sets one Boolean. For example, 137 is 128 + 8 + 1, so
            ' Private Memory Limit, Virtual Memory Limit and Regular Time Interval become True and
            ' the other five become False. Bits above 128 are ignored.
            If (recycleEventValue And 64) = 64 Then
                recyclEventLogConfigChanged = True
            Else
                recyclEventLogConfigChanged = False
            End If
            If (recycleEventValue And 16) = 16 Then
                recyclEventLogIsapiUnhealthy = True
            Else
                recyclEventLogIsapiUnhealthy = False
            End If
            If (recycleEventValue And 32) = 32 Then
                recyclEventLogManualRecycle = True
            Else
                recyclEventLogManualRecycle = False
            End If

            If (recycleEventValue And 128) = 128 Then
                recyclEventLogPrivateMemoryLimit = True
            Else
                recyclEventLogPrivateMemoryLimit = False
            End If

            If (recycleEventValue And 1) = 1 Then
                recyclEventLogRegularTimeIntervel = True
            Else
                recyclEventLogRegularTimeIntervel = False
            End If
            If (recycleEventValue And 2) = 2 Then
                recyclEventLogRequestCountLimit = True
            Else
                recyclEventLogRequestCountLimit = False
            End If
            If (recycleEventValue And 4) = 4 Then
                recyclEventLogSpecificTime = True
            Else
                recyclEventLogSpecificTime = False
            End If
            If (recycleEventValue And 8) = 8 Then
                recyclEventLogVirtualMemoryLimit = True
            Else
                recyclEventLogVirtualMemoryLimit = False
            End If

            ' The parameters follow the column order of this INSERT, which by bit is 64, 16, 32,
            ' 128, 1, 2, 4, 8, not the order of the tests above. The Booleans go into VarChar
            ' parameters, so the provider converts them to text.
            dataAdapterRecycleEvent.InsertCommand = New OleDb.OleDbCommand("INSERT INTO tblRecycleEventLog([Server name],[Application Pool Name],[Configuration Changed],[Isapi Reported Unhealthy],[Manual Recycle],[Private Memory Limit Exceeded],[Regular Time Interval],[Request Limit Exceeded],[Specific Time],[Virtual Memory Limit Exceeded]) VALUES (?,?,?,?,?,?,?,?,?,?)", objCn)
            dataAdapterRecycleEvent.InsertCommand.Parameters.Add("@Server name", Data.OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
            dataAdapterRecycleEvent.InsertCommand.Parameters.Add("@Application Pool Name", Data.OleDb.OleDbType.VarChar, 1024, "Application Pool Name").Value = applicatonPoolName
            dataAdapterRecycleEvent.InsertCommand.Parameters.Add("@Configuration Changed", Data.OleDb.OleDbType.VarChar, 1024, "Configuration Changed").Value = recyclEventLogConfigChanged
            dataAdapterRecycleEvent.InsertCommand.Parameters.Add("@Isapi Reported Unhealthy", Data.OleDb.OleDbType.VarChar, 1024, "Isapi Reported Unhealthy").Value = recyclEventLogIsapiUnhealthy
            dataAdapterRecycleEvent.InsertCommand.Parameters.Add("@Manual Recycle", Data.OleDb.OleDbType.VarChar, 1024, "Manual Recycle").Value = recyclEventLogManualRecycle
            dataAdapterRecycleEvent.InsertCommand.Parameters.Add("@Private Memory Limit Exceeded", Data.OleDb.OleDbType.VarChar, 1024, "Private Memory Limit Exceeded").Value = recyclEventLogPrivateMemoryLimit
            dataAdapterRecycleEvent.InsertCommand.Parameters.Add("@Regular Time Interval", Data.OleDb.OleDbType.VarChar, 1024, "Regular Time Interval").Value = recyclEventLogRegularTimeIntervel
            dataAdapterRecycleEvent.InsertCommand.Parameters.Add("@Request Limit Exceeded", Data.OleDb.OleDbType.VarChar, 1024, "Request Limit Exceeded").Value = recyclEventLogRequestCountLimit
            dataAdapterRecycleEvent.InsertCommand.Parameters.Add("@Specific Time", Data.OleDb.OleDbType.VarChar, 1024, "Specific Time").Value = recyclEventLogSpecificTime
            dataAdapterRecycleEvent.InsertCommand.Parameters.Add("@Virtual Memory Limit Exceeded", Data.OleDb.OleDbType.VarChar, 1024, "Virtual Memory Limit Exceeded").Value = recyclEventLogVirtualMemoryLimit
            dataAdapterRecycleEvent.InsertCommand.ExecuteNonQuery()

            ' periodicRestart is a child of recycling; its memory, privateMemory, requests and
            ' time values are read once and copied into every row written below.
            periodicObject = recyclingObject.GetChildElement("periodicRestart")
            ' The memory attribute is the one bound to Virtual Memory Limit (KB), while
            ' privateMemory goes to Private Memory Limit (KB).
            memoryPeriodicLimit = periodicObject.GetAttributeValue("memory")
            Dim privetMemoryLimit As String = periodicObject.GetAttributeValue("privateMemory")
            reqcount = periodicObject.GetAttributeValue("requests")
            ' time must be a TimeSpan; GetMinuteValue gives the value for the Regular Time
            ' Interval (minutes) column.
            Dim regularTimeinterval As Integer = GetMinuteValue(CType(periodicObject.GetAttributeValue("time"), TimeSpan))

            ' schedule is a further child, and its collection holds the specific restart times
            ' enumerated below.
            dateValue = periodicObject.GetChildElement("schedule")

            Dim iFlag As Boolean = False

            ' One row is written per schedule entry, and each row repeats the memory, request and
            ' interval values. Two scheduled times give two rows for the pool. Each pass disposes
            ' the previous command before building a new one, and the last one built is disposed below.
            For Each timeval In dateValue.GetCollection
                If Not dataAdapterPeriodicRestart.InsertCommand Is Nothing Then dataAdapterPeriodicRestart.InsertCommand.Dispose()
                ' A fresh command is built for each entry because each pass adds a full set of
                ' seven parameters; adding them to one shared command would keep growing its
                ' parameter collection.
                dataAdapterPeriodicRestart.InsertCommand = New OleDb.OleDbCommand("INSERT INTO tblPeriodicRestart([Server name],[Application Pool Name],[Private Memory Limit (KB)],[Regular Time Interval (minutes)],[Request Limit],[Specific Times],[Virtual Memory Limit (KB)]) VALUES (?,?,?,?,?,?,?)", objCn)
                dataAdapterPeriodicRestart.InsertCommand.Parameters.Add("@Server name", Data.OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                dataAdapterPeriodicRestart.InsertCommand.Parameters.Add("@Application Pool Name", Data.OleDb.OleDbType.VarChar, 1024, "Application Pool Name").Value = applicatonPoolName
                dataAdapterPeriodicRestart.InsertCommand.Parameters.Add("@Private Memory Limit (KB)", Data.OleDb.OleDbType.VarChar, 1024, "Private Memory Limit (KB)").Value = privetMemoryLimit
                dataAdapterPeriodicRestart.InsertCommand.Parameters.Add("@Regular Time Interval (minutes)", Data.OleDb.OleDbType.VarChar, 1024, "Regular Time Interval (minutes)").Value = regularTimeinterval
                dataAdapterPeriodicRestart.InsertCommand.Parameters.Add("@Request Limit", Data.OleDb.OleDbType.VarChar, 1024, "Request Limit").Value = reqcount
                value = ""
                ' Each entry's value attribute is turned into text with ToString and stored in
                ' Specific Times.
                value = timeval.GetAttributeValue("value").ToString
                dataAdapterPeriodicRestart.InsertCommand.Parameters.Add("@Specific Times", Data.OleDb.OleDbType.VarChar, 1024, "Specific Times").Value = value

                dataAdapterPeriodicRestart.InsertCommand.Parameters.Add("@Virtual Memory Limit (KB)", Data.OleDb.OleDbType.VarChar, 1024, "Virtual Memory Limit (KB)").Value = memoryPeriodicLimit
                dataAdapterPeriodicRestart.InsertCommand.ExecuteNonQuery()
                ' iFlag is set only after a row has executed, so it records whether the schedule
                ' produced any row at all.
                iFlag = True
            Next


            ' With an empty schedule the loop writes nothing, so one row is still written with an
            ' empty Specific Times. Each pool therefore gets at least one periodic-restart row: no
            ' entries give one row, and three entries give three rows.
            If Not iFlag Then
                ' InsertCommand is still Nothing here, because iFlag is False only when the loop
                ' ran zero times, so nothing needs disposing before this assignment.
                dataAdapterPeriodicRestart.InsertCommand = New OleDb.OleDbCommand("INSERT INTO tblPeriodicRestart([Server name],[Application Pool Name],[Private Memory Limit (KB)],[Regular Time Interval (minutes)],[Request Limit],[Specific Times],[Virtual Memory Limit (KB)]) VALUES (?,?,?,?,?,?,?)", objCn)
                dataAdapterPeriodicRestart.InsertCommand.Parameters.Add("@Server name", Data.OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                dataAdapterPeriodicRestart.InsertCommand.Parameters.Add("@Application Pool Name", Data.OleDb.OleDbType.VarChar, 1024, "Application Pool Name").Value = applicatonPoolName
                dataAdapterPeriodicRestart.InsertCommand.Parameters.Add("@Private Memory Limit (KB)", Data.OleDb.OleDbType.VarChar, 1024, "Private Memory Limit (KB)").Value = privetMemoryLimit
                dataAdapterPeriodicRestart.InsertCommand.Parameters.Add("@Regular Time Interval (minutes)", Data.OleDb.OleDbType.VarChar, 1024, "Regular Time Interval (minutes)").Value = regularTimeinterval
                dataAdapterPeriodicRestart.InsertCommand.Parameters.Add("@Request Limit", Data.OleDb.OleDbType.VarChar, 1024, "Request Limit").Value = reqcount
                value = ""
                dataAdapterPeriodicRestart.InsertCommand.Parameters.Add("@Specific Times", Data.OleDb.OleDbType.VarChar, 1024, "Specific Times").Value = value

                dataAdapterPeriodicRestart.InsertCommand.Parameters.Add("@Virtual Memory Limit (KB)", Data.OleDb.OleDbType.VarChar, 1024, "Virtual Memory Limit (KB)").Value = memoryPeriodicLimit
                dataAdapterPeriodicRestart.InsertCommand.ExecuteNonQuery()
            End If

            ' Reached only when every insert above has executed without an exception.
            success = True
        Catch ex As Exception
            ' The exception is logged with this method's name and its message and is not rethrown,
            ' so callers learn of failure only through the False return.
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            success = False
        Finally
            ' Finally runs on success and failure alike. A command is still Nothing when an
            ' exception came before its table's step, so each command is checked before disposal
            ' and is disposed before its adapter.
            If Not adapterAppPool.InsertCommand Is Nothing Then
                adapterAppPool.InsertCommand.Dispose()
                adapterAppPool.InsertCommand = Nothing
            End If
            If Not adapterAppPool Is Nothing Then
                adapterAppPool.Dispose()
                adapterAppPool = Nothing
            End If

            If Not adapterCPUSettings.InsertCommand Is Nothing Then
                adapterCPUSettings.InsertCommand.Dispose()
                adapterCPUSettings.InsertCommand = Nothing
            End If
            If Not adapterCPUSettings Is Nothing Then
                adapterCPUSettings.Dispose()
                adapterCPUSettings = Nothing
            End If
            If Not adapterProcessModel.InsertCommand Is Nothing Then
                adapterProcessModel.InsertCommand.Dispose()
                adapterProcessModel.InsertCommand = Nothing
            End If
            If Not adapterProcessModel Is Nothing Then
                adapterProcessModel.Dispose()
                adapterProcessModel = Nothing
            End If

            If Not dataAdapterProcessOrphaing.InsertCommand Is Nothing Then
                dataAdapterProcessOrphaing.InsertCommand.Dispose()
                dataAdapterProcessOrphaing.InsertCommand = Nothing
            End If
            If Not dataAdapterProcessOrphaing Is Nothing Then
                dataAdapterProcessOrphaing.Dispose()
                dataAdapterProcessOrphaing = Nothing
            End If


            If Not dataAdapterRapidFailProtection.InsertCommand Is Nothing Then
                dataAdapterRapidFailProtection.InsertCommand.Dispose()
                dataAdapterRapidFailProtection.InsertCommand = Nothing
            End If
            If Not dataAdapterRapidFailProtection Is Nothing Then
                dataAdapterRapidFailProtection.Dispose()
                dataAdapterRapidFailProtection = Nothing
            End If


            If Not dataAdapterRecycle.InsertCommand Is Nothing Then
                dataAdapterRecycle.InsertCommand.Dispose()
                dataAdapterRecycle.InsertCommand = Nothing
            End If
            If Not dataAdapterRecycle Is Nothing Then
                dataAdapterRecycle.Dispose()
                dataAdapterRecycle = Nothing
            End If
            If Not dataAdapterRecycleEvent.InsertCommand Is Nothing Then
                dataAdapterRecycleEvent.InsertCommand.Dispose()
                dataAdapterRecycleEvent.InsertCommand = Nothing
            End If
            If Not dataAdapterRecycleEvent Is Nothing Then
                dataAdapterRecycleEvent.Dispose()
                dataAdapterRecycleEvent = Nothing
            End If
            If Not dataAdapterPeriodicRestart.InsertCommand Is Nothing Then
                dataAdapterPeriodicRestart.InsertCommand.Dispose()
                dataAdapterPeriodicRestart.InsertCommand = Nothing
            End If
            If Not dataAdapterPeriodicRestart Is Nothing Then
                dataAdapterPeriodicRestart.Dispose()
                dataAdapterPeriodicRestart = Nothing
            End If
            ' Setting the ByVal parameter to Nothing clears only this method's copy of the
            ' reference; the caller's variable still refers to the element.
            applicationObject = Nothing

        End Try

        ' Returns the flag set in Try or Catch; the Finally block does not change it.
        Return success

    End Function

  End Class
