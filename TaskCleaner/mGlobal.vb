' Holds the product's name, version and file-name constants, plus one lookup used for folder
' paths. RetrieveDataFromInstallState reads the installer's SOAP-serialized saved state file from
' the executable's folder. It returns the value of the requested property from the first nested
' saved state that holds it. Every path that cannot find or read the value returns the "ARKIIS7"
' folder under common application data instead.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Module mGlobal

    Public Const ProductLongName As String = "Admin Report Kit for IIS 7"
    Public Const ProductShortName As String = "ARKIIS"
    Public Const PRODUCT_VERSION_NUMBER As String = "2.1"

    Public Const UNINSTALL_ERROR_LOG_FILE_NAME As String = "ARKIISErrorLog.txt"

    Public Const DB_NAME_SETTINGS_DATABASE As String = "IISGlobalDatabase.mdb"

    ''' <summary>
    ''' Returns the property value as a string. The "ARKIIS7" default is returned when the file is
    ''' missing, the key is absent or reading fails.
    ''' </summary>
    Function RetrieveDataFromInstallState(ByVal propertyName As String) As String

        Try


            Dim errMessage As String = String.Empty
            Dim propertyValue As String = String.Empty
            ' The default is set first, so a file with no matching entry returns it unchanged.
            propertyValue = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ARKIIS7")

            ' The saved state file is expected next to the running executable.
            Dim installStateFile As String = Path.Combine(Application.StartupPath, "ARKIISInstaller.InstallState")

            If File.Exists(installStateFile) = True Then

                Dim objStream As Stream = Nothing
                Dim bFound As Boolean = False
                Dim objSoapFormatter As SoapFormatter = Nothing
                Dim htproperties As Hashtable = Nothing
                Try
                    ' FileShare.Read lets other readers open this file while it is being read.
                    objStream = New FileStream(installStateFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                    objSoapFormatter = New SoapFormatter
                    ' If the root object is not a Hashtable, the cast throws and the Catch below
                    ' returns the default.
                    htproperties = DirectCast(objSoapFormatter.Deserialize(objStream), Hashtable)

                    If Not (htproperties Is Nothing) And htproperties.ContainsKey("_reserved_nestedSavedStates") Then
                        ' Each element is one nested saved state, searched in order. For example,
                        ' if only the second of three holds "ProgramData", its value is returned
                        ' and the loop stops there.
                        Dim cdFolder() As System.Collections.IDictionary = DirectCast(htproperties("_reserved_nestedSavedStates"), System.Collections.IDictionary())
                        If cdFolder IsNot Nothing Then
                            For Each objCustomAction As System.Collections.IDictionary In cdFolder
                                If objCustomAction.Contains(propertyName) Then
                                    propertyValue = objCustomAction(propertyName).ToString()
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    If bFound = False Then
                        errMessage = String.Format("The INSTALLSTATE file '{0}' does not contain '{1}' information.", installStateFile, propertyName)
                    End If
                Catch ex As Exception
                    errMessage = ex.Message
                    ' Resets to the default on any read or parse failure.
                    propertyValue = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ARKIIS7")
                Finally
                    ' Runs on success and on failure, so the file is always closed before the
                    ' value is returned.
                    If objStream IsNot Nothing Then
                        objStream.Close()
                        objStream = Nothing
                    End If
                    objSoapFormatter = Nothing
                    htproperties = Nothing
                End Try
                Return propertyValue
            Else
                errMessage = String.Format("The INSTALLSTATE file '{0}' is not found in the installation folder.", installStateFile)
                propertyValue = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ARKIIS7")
                Return propertyValue
            End If

        Catch ex As Exception
            ' Any failure outside the file-read block, such as a failure in building the paths,
            ' also gives the default.
            Dim errMessage As String = ex.Message
            Dim propertyValue As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ARKIIS7")

            Return propertyValue
        End Try
    End Function

End Module
