' Reads one IIS site's trust level, appSettings and connectionStrings configuration from the
' server named by _serverName and hands each section to dataCollector, which writes it through a
' database connection opened on _mdbPath. The three Collect methods share one shape: open a
' ServerManager, find the site whose Id matches the requested ID, then walk either its
' applications or each application's virtual directories, depending on _IsApplicationLevel. For
' each non-root path, a dataCollector gets the configuration section and the open connection, and
' the progress reporter gets a message and a percent. Cancel requests are checked after each item;
' a confirmed cancel sets IscancelVirCollection, closes the connection and returns. Errors on one
' item are logged and skipped, while errors elsewhere end the whole run.
Imports Pelvera.ARKIIS.Common
Imports Microsoft.Web.Administration
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports Pelvera.ARKIIS.Reporting

Partial Public Class Common
	Implements ISchedule, ICustomReports, IDisposable

#Region "Variables"
#End Region

#Region "Collcting VirDir Trust Data"
	''' <summary>
	''' Collects the system.web/trust section for each non-root application or virtual directory of
	''' the site with ID selectedWebsiteID. If no site matches, nothing is opened or written, and
	''' the method only disposes the ServerManager.
	''' </summary>
	Private Sub CollectVirDirTrustData(ByVal selectedWebsiteID As String)

		Dim serverManager As ServerManager = Nothing
		Dim appConfiguration As Configuration = Nothing
		Dim tempDBObj As DataBase

		Dim currentProgressID As Integer
		Dim totalProgressID As Integer
		Dim temp As Site
		Dim defaultTrustElement As ConfigurationSection = Nothing

		Dim intVirDirCollectionCount As Integer
		Dim intVirDirCount As Integer
		Dim dc As Object = Nothing

		Dim websiteName As String = String.Empty
		Dim siteID As String = String.Empty

		Dim dbConnection As Object = Nothing
		Dim intProgressCount As Integer
		Dim intProgress As Integer

		tempDBObj = Nothing

		' The ServerManager is opened before the Try, so a failure to reach the server propagates
		' to the caller. Once it is open, the Finally always disposes it, including on the early
		' Returns.
		serverManager = ServerManager.OpenRemote(_serverName)
		tempDBObj = New DataBase

		Try
			currentProgressID = 1
			intProgressCount = 1
			totalProgressID = serverManager.Sites.Count

			' Sites are scanned by index. Only the first site whose Id matches is processed,
			' because the match branch always returns.
			For intVirDirCollectionCount = 0 To totalProgressID - 1
				temp = serverManager.Sites(intVirDirCollectionCount)
				siteID = temp.Id

				websiteName = temp.Name
				' siteID holds the site's Id converted to text, so the match is a string
				' comparison against selectedWebsiteID.
				If (selectedWebsiteID = siteID) Then

					' If the database cannot be opened, the method returns without collecting
					' anything; the Finally still disposes the ServerManager.
					If Not tempDBObj.OpenConnection(dbConnection, _mdbPath) Then
						Return
					End If
					' Application mode reads each application's own configuration. Otherwise each
					' virtual directory inside each application is read.
					If _IsApplicationLevel Then
						For Each tmpApplication As Microsoft.Web.Administration.Application In temp.Applications
							' The divisor is the application count minus one, excluding the root
							' application that is skipped below. It is recomputed on each pass but
							' does not change.
							intProgress = temp.Applications.Count - 1
							Dim strTemp As String = tmpApplication.Path
							' The site root "/" is skipped, so it produces neither a record nor a
							' progress step.
							If Not strTemp = "/" Then
								' Keeps only the last path segment as the display name. For
								' example, "/shop/api" has its last "/" at position 6, so Mid from
								' position 7 gives "api".
								strTemp = Mid(strTemp, InStrRev(strTemp, "/") + 1)
								Dim locationPath As String = temp.Name + tmpApplication.Path
								' Configuration is read at the location "<site name><application
								' path>". An example is "Default Web Site/shop".
								appConfiguration = serverManager.GetWebConfiguration(locationPath)
								Try
									defaultTrustElement = appConfiguration.GetSection("system.web/trust")
									' The application-level and virtual-directory calls differ
									' only in the fifth argument (False here, True there) and the
									' tenth (True here, False there).
									dc = New dataCollector(defaultTrustElement, _serverName, websiteName, siteID, False, locationPath, strTemp, True, False, True, False)
									dc.getTrustProperties(dbConnection)
									' Percent equals the success count over the number of non-root
									' applications. For example, the 3rd success of 4 gives
									' CInt(0.75 * 100) = 75.
									processStatusUpdater.OnProcessStatusUpdate("Processing '" & strTemp & "'", CInt((intProgressCount / intProgress) * 100))
									intProgressCount = intProgressCount + 1
									dc = Nothing
								Catch ex As Exception
									' A failure on one application is logged under the running
									' method's name and the loop continues. Progress is not
									' advanced, so later percents count only successes.
									ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
									defaultTrustElement = Nothing
								End Try
							End If
							' CancelProcess is called on every request, but the run stops only
							' when isCanceled is True afterwards; otherwise the loop carries on.
							If (processStatusUpdater.IsCancelRequested) Then
								processStatusUpdater.CancelProcess()
								If (isCanceled) Then
									IscancelVirCollection = True
									tempDBObj.CloseConnection(dbConnection)
									Return
								End If
							End If
						Next
					Else
						For Each tmpApplication As Microsoft.Web.Administration.Application In temp.Applications
							' The divisor is the application's virtual directory count minus its
							' root directory. For example, an application with 3 directories, one
							' of them "/", reports 50 and then 100.
							intVirDirCount = tmpApplication.VirtualDirectories.Count - 1
							' Progress restarts at 1 for each application, so the percent covers
							' only the current application's directories.
							currentProgressID = 1

							For Each tempVirDir As VirtualDirectory In tmpApplication.VirtualDirectories
								Dim strTemp As String = tempVirDir.Path

								If Not strTemp = "/" Then

									strTemp = Mid(strTemp, InStrRev(strTemp, "/") + 1)
									' The stored locationPath omits the application path, while
									' the configuration path below includes it. For application
									' "/shop" and directory "/img", these are "Site/img" and
									' "Site/shop/img".
									Dim locationPath As String = temp.Name + tempVirDir.Path
									' TrimEnd drops the root application's "/" so that the joined
									' path does not contain "//".
									appConfiguration = serverManager.GetWebConfiguration(temp.Name + tmpApplication.Path.TrimEnd("/"c) + tempVirDir.Path)

									Try
										defaultTrustElement = appConfiguration.GetSection("system.web/trust")
										' Same failure handling as the application branch: the
										' error is logged, the section is cleared, and progress
										' does not move.
										dc = New dataCollector(defaultTrustElement, _serverName, websiteName, siteID, True, locationPath, strTemp, True, False, False, False)
										dc.getTrustProperties(dbConnection)
										processStatusUpdater.OnProcessStatusUpdate("Processing '" & strTemp & "'", CInt((currentProgressID / intVirDirCount) * 100))
										currentProgressID = currentProgressID + 1
										dc = Nothing
									Catch ex As Exception
										ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
										defaultTrustElement = Nothing
									End Try
								End If

								If (processStatusUpdater.IsCancelRequested) Then
									processStatusUpdater.CancelProcess()
									If (isCanceled) Then
										IscancelVirCollection = True
										tempDBObj.CloseConnection(dbConnection)
										Return
									End If
								End If
							Next

							' A second check after each application's directories are done also
							' catches a cancel requested when that application had no directories
							' to visit.
							If (processStatusUpdater.IsCancelRequested) Then
								processStatusUpdater.CancelProcess()
								If (isCanceled) Then
									IscancelVirCollection = True
									tempDBObj.CloseConnection(dbConnection)
									Return
								End If
							End If
						Next
					End If

					' The connection is closed on this normal exit, on a cancel and in the
					' outer Catch.
					tempDBObj.CloseConnection(dbConnection)
					Return
				End If
			Next
		Catch ex As Exception
			' Any other error ends the run: it is logged under a fixed source and method name, and
			' the connection is closed here because the normal close was skipped.
			ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirTrustData", ex.Message)
			tempDBObj.CloseConnection(dbConnection)
		Finally
			appConfiguration = Nothing
			defaultTrustElement = Nothing
			' The ServerManager is disposed on every path that reached the Try, including the
			' early Return when the connection fails to open.
			serverManager.Dispose()
			serverManager = Nothing
			tempDBObj = Nothing
		End Try

	End Sub

#End Region

#Region "Collcting VirDir Application Setting Data"
	''' <summary>
	''' Mirrors CollectVirDirTrustData step for step. It reads the appSettings section instead and
	''' passes it to getApplicationSettingProperties, with the same site lookup, progress, cancel
	''' and error handling.
	''' </summary>
	Private Sub CollectVirDirApplicationSetting(ByVal selectedWebsiteID As String)

		Dim serverManager As ServerManager = Nothing
		Dim appConfiguration As Configuration = Nothing

		Dim currentProgressID As Integer
		Dim totalProgressID As Integer
		Dim temp As Site
		Dim defaultApplicationSettingsElement As ConfigurationSection = Nothing

		Dim intVirDirCollectionCount As Integer
		Dim intVirDirCount As Integer
		Dim dc As Object = Nothing

		Dim websiteName As String = String.Empty
		Dim siteID As String = String.Empty
		Dim tempDBObj As DataBase
		Dim dbConnection As Object = Nothing

		Dim intProgressCount As Integer
		Dim intProgress As Integer

		tempDBObj = Nothing

		serverManager = ServerManager.OpenRemote(_serverName)
		tempDBObj = New DataBase

		Try
			currentProgressID = 1
			intProgressCount = 1
			totalProgressID = serverManager.Sites.Count

			For intVirDirCollectionCount = 0 To totalProgressID - 1
				temp = serverManager.Sites(intVirDirCollectionCount)
				siteID = temp.Id

				websiteName = temp.Name
				If (selectedWebsiteID = siteID) Then

					If Not tempDBObj.OpenConnection(dbConnection, _mdbPath) Then
						Return
					End If
					If _IsApplicationLevel Then

						For Each tmpApplication As Microsoft.Web.Administration.Application In temp.Applications

							intProgress = temp.Applications.Count - 1

							Dim strTemp As String = tmpApplication.Path
							If Not strTemp = "/" Then
								strTemp = Mid(strTemp, InStrRev(strTemp, "/") + 1)
								Dim locationPath As String = temp.Name + tmpApplication.Path
								appConfiguration = serverManager.GetWebConfiguration(locationPath)

								Try
									' appSettings is read at the application's own location, which
									' includes any values it inherits from higher levels of
									' configuration.
									defaultApplicationSettingsElement = appConfiguration.GetSection("appSettings")
									dc = New dataCollector(defaultApplicationSettingsElement, _serverName, websiteName, siteID, False, locationPath, strTemp, True, False, True, False)
									dc.getApplicationSettingProperties(dbConnection)
									processStatusUpdater.OnProcessStatusUpdate("Processing '" & strTemp & "'", CInt((intProgressCount / intProgress) * 100))
									intProgressCount = intProgressCount + 1
									dc = Nothing
								Catch ex As Exception
									ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
									defaultApplicationSettingsElement = Nothing
								End Try
							End If
							If (processStatusUpdater.IsCancelRequested) Then
								processStatusUpdater.CancelProcess()
								If (isCanceled) Then
									IscancelVirCollection = True
									tempDBObj.CloseConnection(dbConnection)
									Return
								End If
							End If
						Next
					Else
						For Each tmpApplication As Microsoft.Web.Administration.Application In temp.Applications
							intVirDirCount = tmpApplication.VirtualDirectories.Count - 1
							currentProgressID = 1

							For Each tempVirDir As VirtualDirectory In tmpApplication.VirtualDirectories
								Dim strTemp As String = tempVirDir.Path

								If Not strTemp = "/" Then

									strTemp = Mid(strTemp, InStrRev(strTemp, "/") + 1)
									Dim locationPath As String = temp.Name + tempVirDir.Path
									' As in the trust collection, the configuration path joins the
									' application path and the directory path, while the stored
									' locationPath does not.
									appConfiguration = serverManager.GetWebConfiguration(temp.Name + tmpApplication.Path.TrimEnd("/"c) + tempVirDir.Path)

									Try
										defaultApplicationSettingsElement = appConfiguration.GetSection("appSettings")
										' The flag arguments match those of the trust collection's
										' virtual-directory branch.
										dc = New dataCollector(defaultApplicationSettingsElement, _serverName, websiteName, siteID, True, locationPath, strTemp, True, False, False, False)
										dc.getApplicationSettingProperties(dbConnection)
										processStatusUpdater.OnProcessStatusUpdate("Processing '" & strTemp & "'", CInt((currentProgressID / intVirDirCount) * 100))
										currentProgressID = currentProgressID + 1
										dc = Nothing
									Catch ex As Exception
										ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
										defaultApplicationSettingsElement = Nothing
									End Try
								End If

								If (processStatusUpdater.IsCancelRequested) Then
									processStatusUpdater.CancelProcess()
									If (isCanceled) Then
										IscancelVirCollection = True
										tempDBObj.CloseConnection(dbConnection)
										Return
									End If
								End If
							Next

							If (processStatusUpdater.IsCancelRequested) Then
								processStatusUpdater.CancelProcess()
								If (isCanceled) Then
									IscancelVirCollection = True
									tempDBObj.CloseConnection(dbConnection)
									Return
								End If
							End If
						Next
					End If

					' The connection is closed on this normal exit; the cancel paths and the outer
					' Catch close it themselves.
					tempDBObj.CloseConnection(dbConnection)
					Return
				End If


			Next
		Catch ex As Exception
			' The source "WebSites" and the literal method name differ from the per-item log
			' entries, which use "Common" and the reflected name.
			ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirApplicationSetting", ex.Message)
			tempDBObj.CloseConnection(dbConnection)
		Finally
			appConfiguration = Nothing
			defaultApplicationSettingsElement = Nothing
			serverManager.Dispose()
			serverManager = Nothing
			tempDBObj = Nothing
		End Try

	End Sub

#End Region

#Region "Collcting VirDir Connection Strings Data"
	''' <summary>
	''' Mirrors the other two collections. It reads the connectionStrings section and passes it to
	''' getConnectionStringsProperties, with the same site lookup, two walking modes, progress,
	''' cancel and error handling.
	''' </summary>
	Private Sub CollectVirDirConnectionStringsData(ByVal selectedWebsiteID As String)

		Dim serverManager As ServerManager = Nothing
		Dim appConfiguration As Configuration = Nothing
		Dim tempDBObj As DataBase

		Dim currentProgressID As Integer
		Dim totalProgressID As Integer
		Dim temp As Site
		Dim defaultConnectionStringsElement As ConfigurationSection = Nothing

		Dim intVirDirCollectionCount As Integer
		Dim intVirDirCount As Integer
		Dim dc As Object = Nothing

		Dim websiteName As String = String.Empty
		Dim siteID As String = String.Empty

		Dim dbConnection As Object = Nothing
		Dim intProgressCount As Integer
		Dim intProgress As Integer

		tempDBObj = Nothing

		serverManager = ServerManager.OpenRemote(_serverName)
		tempDBObj = New DataBase

		Try
			currentProgressID = 1
			intProgressCount = 1
			totalProgressID = serverManager.Sites.Count

			For intVirDirCollectionCount = 0 To totalProgressID - 1
				temp = serverManager.Sites(intVirDirCollectionCount)
				siteID = temp.Id

				websiteName = temp.Name
				If (selectedWebsiteID = siteID) Then

					If Not tempDBObj.OpenConnection(dbConnection, _mdbPath) Then
						Return
					End If
					If _IsApplicationLevel Then
						For Each tmpApplication As Microsoft.Web.Administration.Application In temp.Applications
							intProgress = temp.Applications.Count - 1
							Dim strTemp As String = tmpApplication.Path
							If Not strTemp = "/" Then
								strTemp = Mid(strTemp, InStrRev(strTemp, "/") + 1)
								Dim locationPath As String = temp.Name + tmpApplication.Path
								appConfiguration = serverManager.GetWebConfiguration(locationPath)

								Try
									' The section comes from the application's effective
									' configuration, so a failure to read it only skips this
									' application.
									defaultConnectionStringsElement = appConfiguration.GetSection("connectionStrings")
									dc = New dataCollector(defaultConnectionStringsElement, _serverName, websiteName, siteID, False, locationPath, strTemp, True, False, True, False)
									dc.getConnectionStringsProperties(dbConnection)
									processStatusUpdater.OnProcessStatusUpdate("Processing '" & strTemp & "'", CInt((intProgressCount / intProgress) * 100))
									intProgressCount = intProgressCount + 1
									dc = Nothing
								Catch ex As Exception
									ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
									defaultConnectionStringsElement = Nothing
								End Try

							End If
							If (processStatusUpdater.IsCancelRequested) Then
								processStatusUpdater.CancelProcess()
								If (isCanceled) Then
									IscancelVirCollection = True
									tempDBObj.CloseConnection(dbConnection)
									Return
								End If
							End If
						Next
					Else
						For Each tmpApplication As Microsoft.Web.Administration.Application In temp.Applications
							intVirDirCount = tmpApplication.VirtualDirectories.Count - 1
							currentProgressID = 1

							For Each tempVirDir As VirtualDirectory In tmpApplication.VirtualDirectories
								Dim strTemp As String = tempVirDir.Path

								If Not strTemp = "/" Then

									strTemp = Mid(strTemp, InStrRev(strTemp, "/") + 1)
									Dim locationPath As String = temp.Name + tempVirDir.Path
									' The configuration path joins the site, the trimmed
									' application path and the directory path, as in the other two
									' methods.
									appConfiguration = serverManager.GetWebConfiguration(temp.Name + tmpApplication.Path.TrimEnd("/"c) + tempVirDir.Path)

									Try
										defaultConnectionStringsElement = appConfiguration.GetSection("connectionStrings")
										' The flag arguments match those of the virtual-directory
										' branches above.
										dc = New dataCollector(defaultConnectionStringsElement, _serverName, websiteName, siteID, True, locationPath, strTemp, True, False, False, False)
										dc.getConnectionStringsProperties(dbConnection)
										processStatusUpdater.OnProcessStatusUpdate("Processing '" & strTemp & "'", CInt((currentProgressID / intVirDirCount) * 100))
										currentProgressID = currentProgressID + 1
										dc = Nothing
									Catch ex As Exception
										ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
										defaultConnectionStringsElement = Nothing
									End Try
								End If

								If (processStatusUpdater.IsCancelRequested) Then
									processStatusUpdater.CancelProcess()
									If (isCanceled) Then
										IscancelVirCollection = True
										tempDBObj.CloseConnection(dbConnection)
										Return
									End If
								End If
							Next

							If (processStatusUpdater.IsCancelRequested) Then
								processStatusUpdater.CancelProcess()
								If (isCanceled) Then
									IscancelVirCollection = True
									tempDBObj.CloseConnection(dbConnection)
									Return
								End If
							End If
						Next
					End If

					' This is the normal close for a matched site, after both walking modes have
					' finished.
					tempDBObj.CloseConnection(dbConnection)
					Return
				End If
			Next
		Catch ex As Exception
			' A failure outside the per-item Try ends the collection; the connection is closed
			' before the Finally disposes the ServerManager.
			ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirConnectionStringsData", ex.Message)
			tempDBObj.CloseConnection(dbConnection)
		Finally
			appConfiguration = Nothing
			defaultConnectionStringsElement = Nothing
			serverManager.Dispose()
			serverManager = Nothing
			tempDBObj = Nothing
		End Try

	End Sub

#End Region

End Class
