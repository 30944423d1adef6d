' Turns a field picked on a filter tab into the column reference and table text that the filter
' query works with, inside the partial DataBase class. The caller passes the tab name and the
' displayed field. The single method picks the field groups for that tab, each group paired with
' one table name, and checks the groups in a fixed order. The first group that lists the field
' prefixes it with that group's alias and writes the table name plus the same alias back through
' the ByRef argument. Nothing is kept between calls; on an exception the error is logged and an
' empty string is returned.
Option Strict Off
Option Explicit On
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary

Imports System.Collections
Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32

Imports ADODB
Imports Pelvera.Common.ArkConnection
Imports Pelvera.Office.Application.Security
Imports Pelvera.Office.Application.Recover
Imports Pelvera.Office.Application.Logging
Partial Public Class DataBase
    Implements IDisposable


    ''' <summary>
    ''' Changes the user selected field name from Filter Combo to actual fieldname
    ''' </summary>
    ''' <param name="selectedTabForFilter">ByVal selectedTabForFilter As String: Selected tab name from the Filter tab colombo box</param>
    ''' <param name="selectedFieldForFilter">ByVal selectedFieldForFilter As String: Selected field name from the Filter tab colombo box</param>
    ''' <param name="tableNameForselectedField">ByRef tableNameForselectedField As String: Related table name for the select field and tab</param>
    ''' <returns>Returns actual field name, tnd of data type string</returns>
    Public Function ChangeFilterFieldName(ByVal selectedTabForFilter As String, ByVal selectedFieldForFilter As String, ByRef tableNameForselectedField As String) As String
        ' Every step below runs inside this Try, so any exception ends in the Catch, which returns
        ' an empty string. Callers should treat an empty result as a failure, not as a field name.
        Try
            ' Tab names must equal one of the Case strings exactly. A tab not listed here skips
            ' the whole Select, so the field is returned as given and tableNameForselectedField
            ' keeps whatever the caller passed in. The same happens when a known tab is given a
            ' field that is in none of its lists.
            Select Case selectedTabForFilter
                ' Site-level ASP settings use six groups, checked in this order: Behavior,
                ' Debugging, Sessions, Limits, Cache and ComPlus. Each group has its own table and
                ' alias.
                Case "ASP"


                    ' Besides its own settings, the general list holds the columns that identify a
                    ' site ([Server name], [Web Site Name], [Site Index]). Those columns appear in
                    ' no other list here, so a filter on them always resolves against the behavior
                    ' table.
                    Dim aspGeneralArray() As String = {"[Server name]", "[Web Site Name]", "[Site Index]", "[Enable Buffering]", "[Script Language]"}

                    ' Only the bare table name is kept here. The alias is appended when a field
                    ' matches, so the table text and the field prefix always use the same word.
                    Dim aspGeneralTableName As String = "tblASPBehaviorSettings"

                    Dim aspDebugArray() As String = {"[Send Errors To Browser]", "[Enable Client-side Debugging]"}

                    Dim aspDebugTableName As String = "tblASPDebuggingSettings"

                    Dim aspSessionsArray() As String = {"[Enable Session State]", "[Maximum Sessions]"}

                    Dim aspSessionTableName As String = "tblASPSessionSettings"

                    Dim aspLimitsArray() As String = {"[Queue Length]", "[Response Buffering Limit]"}

                    Dim aspLimitsTableName As String = "tblASPLimitsSettings"

                    Dim aspCacheArray() As String = {"[Cache Directory Path]", "[Maximum Memory Cached Files]"}

                    Dim aspCacheTableName As String = "tblASPCacheSettings"

                    Dim aspComPlusArray() As String = {"[Partition ID]"}

                    Dim aspComPlusTableName As String = "tblASPComPlusSettings"

                    Dim strAspGeneral As String

                    ' Each loop compares against selectedFieldForFilter as earlier loops left it.
                    ' After a match the value carries a prefix, such as "Behavior.[Server name]",
                    ' and no entry in any later list equals that text. At most one group therefore
                    ' rewrites the field and the table for a call.
                    For Each strAspGeneral In aspGeneralArray
                        If strAspGeneral = selectedFieldForFilter Then
                            ' Worked case: "[Enable Buffering]" becomes "Behavior.[Enable
                            ' Buffering]". The bracketed column is kept intact and only the alias
                            ' and a dot are put in front.
                            selectedFieldForFilter = "Behavior." & selectedFieldForFilter
                            ' The table text is the table name, a space, then the alias: here
                            ' "tblASPBehaviorSettings Behavior". The alias matches the prefix just
                            ' added to the field, so the two can be used together.
                            tableNameForselectedField = aspGeneralTableName & " Behavior"
                            ' Entries within a list are distinct, so leaving at the first hit
                            ' changes only how long the scan runs, not the result.
                            Exit For
                        End If
                    Next

                    Dim strAspDebug As String

                    For Each strAspDebug In aspDebugArray
                        If strAspDebug = selectedFieldForFilter Then
                            ' Worked case: "[Send Errors To Browser]" becomes "Debugging.[Send
                            ' Errors To Browser]", with table text "tblASPDebuggingSettings
                            ' Debugging".
                            selectedFieldForFilter = "Debugging." & selectedFieldForFilter
                            tableNameForselectedField = aspDebugTableName & " Debugging"
                            Exit For
                        End If
                    Next

                    Dim strAspSession As String

                    For Each strAspSession In aspSessionsArray
                        If strAspSession = selectedFieldForFilter Then
                            ' Worked case: "[Maximum Sessions]" becomes "Sessions.[Maximum
                            ' Sessions]", with table text "tblASPSessionSettings Sessions".
                            selectedFieldForFilter = "Sessions." & selectedFieldForFilter
                            tableNameForselectedField = aspSessionTableName & " Sessions"
                            Exit For
                        End If
                    Next

                    Dim strAspLimits As String

                    For Each strAspLimits In aspLimitsArray
                        If strAspLimits = selectedFieldForFilter Then
                            ' Worked case: "[Queue Length]" becomes "Limits.[Queue Length]", with
                            ' table text "tblASPLimitsSettings Limits".
                            selectedFieldForFilter = "Limits." & selectedFieldForFilter
                            tableNameForselectedField = aspLimitsTableName & " Limits"
                            Exit For
                        End If
                    Next

                    Dim strAspCache As String

                    For Each strAspCache In aspCacheArray
                        If strAspCache = selectedFieldForFilter Then
                            ' Worked case: "[Cache Directory Path]" becomes "Cache.[Cache
                            ' Directory Path]", with table text "tblASPCacheSettings Cache".
                            selectedFieldForFilter = "Cache." & selectedFieldForFilter
                            tableNameForselectedField = aspCacheTableName & " Cache"
                            Exit For
                        End If
                    Next
                    Dim strAspComPlus As String

                    ' The ComPlus list has a single entry, so this loop rewrites the field only
                    ' when it is "[Partition ID]".
                    For Each strAspComPlus In aspComPlusArray
                        If strAspComPlus = selectedFieldForFilter Then
                            selectedFieldForFilter = "ComPlus." & selectedFieldForFilter
                            tableNameForselectedField = aspComPlusTableName & " ComPlus"
                            Exit For
                        End If
                    Next

                ' Site-level authentication uses five groups, one for each authentication kind.
                ' Each group's Enabled column is accepted in two spellings: alias-qualified
                ' "X.[Enabled]" and fully bracketed "[X.Enabled]". Both spellings give the same
                ' result.
                Case "Authentication"

                    ' The anonymous list also carries the site-identifying columns, so filters on
                    ' server, site name or site index resolve against the anonymous table on this
                    ' tab.
                    Dim AuthenticationAnonymousArray() As String = {"[Server name]", "[Web Site Name]", "[Site Index]", "AnonymousAuthentication.[Enabled]", "[AnonymousAuthentication.Enabled]", "[User name]"}

                    Dim AuthenticationAnonymousTableName As String = "tblAnonymousAuthentication"

                    Dim AuthenticationBasicArray() As String = {"BasicAuthentication.[Enabled]", "[BasicAuthentication.Enabled]", "[Default Logon Domain]"}

                    Dim AuthenticationBasicTableName As String = "tblBasicAuthentication"

                    Dim AuthenticationWindowsArray() As String = {"WindowsAuthentication.[Enabled]", "[WindowsAuthentication.Enabled]"}

                    Dim AuthenticationWindowsTableName As String = "tblWindowsAuthentication"

                    Dim AuthenticationDigestArray() As String = {"DigestAuthentication.[Enabled]", "[DigestAuthentication.Enabled]"}

                    Dim AuthenticationDigestTableName As String = "tblDigestAuthentication"

                    Dim AuthenticationClntCertMapArray() As String = {"ClientCertificateMapAuthentication.[Enabled]", "[ClientCertificateMapAuthentication.Enabled]"}

                    Dim AuthenticationClntCertMapTableName As String = "tblClntCertMapAuthentication"

                    Dim strAuthenticationAnonymous As String

                    For Each strAuthenticationAnonymous In AuthenticationAnonymousArray
                        If strAuthenticationAnonymous = selectedFieldForFilter Then
                            ' The two Enabled spellings are turned into the one bracketed form and
                            ' get no extra prefix. Any other matched field gets the alias. Worked
                            ' case: "[User name]" becomes "AnonymousAuthentication.[User name]".
                            If Not (selectedFieldForFilter = "AnonymousAuthentication.[Enabled]" Or selectedFieldForFilter = "[AnonymousAuthentication.Enabled]") Then
                                selectedFieldForFilter = "AnonymousAuthentication." & selectedFieldForFilter
                                tableNameForselectedField = AuthenticationAnonymousTableName & " AnonymousAuthentication"
                            Else
                                ' Worked case: both "AnonymousAuthentication.[Enabled]" and
                                ' "[AnonymousAuthentication.Enabled]" come back as
                                ' "[AnonymousAuthentication.Enabled]". The table text is still
                                ' "tblAnonymousAuthentication AnonymousAuthentication", the same
                                ' as for the other fields in this group.
                                selectedFieldForFilter = "[AnonymousAuthentication.Enabled]"
                                tableNameForselectedField = AuthenticationAnonymousTableName & " AnonymousAuthentication"
                            End If
                            ' If the input was the dotted spelling, the rewritten value equals the
                            ' bracketed entry later in this list. Without this exit the loop would
                            ' reach that entry and take the Else branch again, with the same
                            ' outcome. The exit only ends the scan.
                            Exit For
                        End If
                    Next

                    Dim strAuthenticationBasic As String

                    ' The basic list mixes the two Enabled spellings with one ordinary column.
                    ' Worked case: "[Default Logon Domain]" becomes "BasicAuthentication.[Default
                    ' Logon Domain]", with table text "tblBasicAuthentication
                    ' BasicAuthentication".
                    For Each strAuthenticationBasic In AuthenticationBasicArray
                        If strAuthenticationBasic = selectedFieldForFilter Then
                            If Not (selectedFieldForFilter = "BasicAuthentication.[Enabled]" Or selectedFieldForFilter = "[BasicAuthentication.Enabled]") Then
                                selectedFieldForFilter = "BasicAuthentication." & selectedFieldForFilter
                                tableNameForselectedField = AuthenticationBasicTableName & " BasicAuthentication"
                            Else
                                selectedFieldForFilter = "[BasicAuthentication.Enabled]"
                                tableNameForselectedField = AuthenticationBasicTableName & " BasicAuthentication"
                            End If
                            Exit For
                        End If
                    Next

                    Dim strAuthenticationWindows As String

                    ' The Windows list holds only the two Enabled spellings, so every match here
                    ' takes the Else branch and returns "[WindowsAuthentication.Enabled]".
                    For Each strAuthenticationWindows In AuthenticationWindowsArray
                        If strAuthenticationWindows = selectedFieldForFilter Then
                            If Not (selectedFieldForFilter = "WindowsAuthentication.[Enabled]" Or selectedFieldForFilter = "[WindowsAuthentication.Enabled]") Then
                                selectedFieldForFilter = "WindowsAuthentication." & selectedFieldForFilter
                                tableNameForselectedField = AuthenticationWindowsTableName & " WindowsAuthentication"
                            Else
                                selectedFieldForFilter = "[WindowsAuthentication.Enabled]"
                                tableNameForselectedField = AuthenticationWindowsTableName & " WindowsAuthentication"
                            End If
                            Exit For
                        End If
                    Next

                    Dim strAuthenticationDigest As String

                    ' Like the Windows group, the digest list holds only its two Enabled
                    ' spellings, so every match returns "[DigestAuthentication.Enabled]" with
                    ' table text "tblDigestAuthentication DigestAuthentication".
                    For Each strAuthenticationDigest In AuthenticationDigestArray
                        If strAuthenticationDigest = selectedFieldForFilter Then
                            If Not (selectedFieldForFilter = "DigestAuthentication.[Enabled]" Or selectedFieldForFilter = "[DigestAuthentication.Enabled]") Then
                                selectedFieldForFilter = "DigestAuthentication." & selectedFieldForFilter
                                tableNameForselectedField = AuthenticationDigestTableName & " DigestAuthentication"
                            Else
                                selectedFieldForFilter = "[DigestAuthentication.Enabled]"
                                tableNameForselectedField = AuthenticationDigestTableName & " DigestAuthentication"
                            End If
                            Exit For
                        End If
                    Next

                    Dim strAuthenticationClntCertMap As String

                    ' The table name uses "Clnt" while the alias and field prefix spell out
                    ' "ClientCertificateMapAuthentication". The table text is the short table name
                    ' followed by the long alias.
                    For Each strAuthenticationClntCertMap In AuthenticationClntCertMapArray
                        If strAuthenticationClntCertMap = selectedFieldForFilter Then
                            If Not (selectedFieldForFilter = "ClientCertificateMapAuthentication.[Enabled]" Or selectedFieldForFilter = "[ClientCertificateMapAuthentication.Enabled]") Then
                                selectedFieldForFilter = "ClientCertificateMapAuthentication." & selectedFieldForFilter
                                tableNameForselectedField = AuthenticationClntCertMapTableName & " ClientCertificateMapAuthentication"
                            Else
                                selectedFieldForFilter = "[ClientCertificateMapAuthentication.Enabled]"
                                tableNameForselectedField = AuthenticationClntCertMapTableName & " ClientCertificateMapAuthentication"
                            End If
                            Exit For
                        End If
                    Next
                ' Directory-level ASP settings use the same six groups and aliases as the
                ' site-level tab, but against the Vir tables. The general list has [Directory
                ' Path] and [Directory Name] in place of [Web Site Name]. A [Web Site Name] field
                ' on this tab therefore matches nothing and is returned unchanged.
                Case "VirASP"


                    ' The directory-identifying columns sit in the general list, so filters on
                    ' them resolve against the Vir behavior table.
                    Dim aspGeneralArray() As String = {"[Server name]", "[Site Index]", "[Directory Path]", "[Directory Name]", "[Enable Buffering]", "[Script Language]"}

                    Dim aspGeneralTableName As String = "tblVirASPBehaviorSettings"

                    Dim aspDebugArray() As String = {"[Send Errors To Browser]", "[Enable Client-side Debugging]"}

                    Dim aspDebugTableName As String = "tblVirASPDebuggingSettings"

                    Dim aspSessionsArray() As String = {"[Enable Session State]", "[Maximum Sessions]"}

                    Dim aspSessionTableName As String = "tblVirASPSessionSettings"

                    Dim aspLimitsArray() As String = {"[Queue Length]", "[Response Buffering Limit]"}

                    Dim aspLimitsTableName As String = "tblVirASPLimitsSettings"

                    Dim aspCacheArray() As String = {"[Cache Directory Path]", "[Maximum Memory Cached Files]"}

                    Dim aspCacheTableName As String = "tblVirASPCacheSettings"

                    Dim aspComPlusArray() As String = {"[Partition ID]"}

                    Dim aspComPlusTableName As String = "tblVirASPComPlusSettings"

                    Dim strAspGeneral As String

                    For Each strAspGeneral In aspGeneralArray
                        If strAspGeneral = selectedFieldForFilter Then
                            ' Worked case: "[Directory Path]" becomes "Behavior.[Directory Path]",
                            ' with table text "tblVirASPBehaviorSettings Behavior".
                            selectedFieldForFilter = "Behavior." & selectedFieldForFilter
                            tableNameForselectedField = aspGeneralTableName & " Behavior"
                            Exit For
                        End If
                    Next

                    Dim strAspDebug As String

                    ' The remaining loops mirror the site-level ASP tab. Only the table part of
                    ' the returned text differs, for example "tblVirASPDebuggingSettings
                    ' Debugging".
                    For Each strAspDebug In aspDebugArray
                        If strAspDebug = selectedFieldForFilter Then
                            selectedFieldForFilter = "Debugging." & selectedFieldForFilter
                            tableNameForselectedField = aspDebugTableName & " Debugging"
                            Exit For
                        End If
                    Next

                    Dim strAspSession As String

                    For Each strAspSession In aspSessionsArray
                        If strAspSession = selectedFieldForFilter Then
                            selectedFieldForFilter = "Sessions." & selectedFieldForFilter
                            tableNameForselectedField = aspSessionTableName & " Sessions"
                            Exit For
                        End If
                    Next

                    Dim strAspLimits As String

                    For Each strAspLimits In aspLimitsArray
                        If strAspLimits = selectedFieldForFilter Then
                            selectedFieldForFilter = "Limits." & selectedFieldForFilter
                            tableNameForselectedField = aspLimitsTableName & " Limits"
                            Exit For
                        End If
                    Next

                    Dim strAspCache As String

                    For Each strAspCache In aspCacheArray
                        If strAspCache = selectedFieldForFilter Then
                            selectedFieldForFilter = "Cache." & selectedFieldForFilter
                            tableNameForselectedField = aspCacheTableName & " Cache"
                            Exit For
                        End If
                    Next
                    Dim strAspComPlus As String

                    ' As on the site-level tab, the only field resolved to ComPlus is "[Partition
                    ' ID]".
                    For Each strAspComPlus In aspComPlusArray
                        If strAspComPlus = selectedFieldForFilter Then
                            selectedFieldForFilter = "ComPlus." & selectedFieldForFilter
                            tableNameForselectedField = aspComPlusTableName & " ComPlus"
                            Exit For
                        End If
                    Next

                ' Directory-level authentication keeps the five groups and the two-spelling
                ' handling of the Enabled columns. The anonymous list swaps [Web Site Name] for
                ' the directory columns, and every table name gains the Vir prefix.
                Case "VirAuthentication"

                    Dim AuthenticationAnonymousArray() As String = {"[Server name]", "[Site Index]", "[Directory Path]", "[Directory Name]", "AnonymousAuthentication.[Enabled]", "[AnonymousAuthentication.Enabled]", "[User name]"}

                    Dim AuthenticationAnonymousTableName As String = "tblVirAnonymousAuthentication"

                    Dim AuthenticationBasicArray() As String = {"BasicAuthentication.[Enabled]", "[BasicAuthentication.Enabled]", "[Default Logon Domain]"}

                    Dim AuthenticationBasicTableName As String = "tblVirBasicAuthentication"

                    Dim AuthenticationWindowsArray() As String = {"WindowsAuthentication.[Enabled]", "[WindowsAuthentication.Enabled]"}

                    Dim AuthenticationWindowsTableName As String = "tblVirWindowsAuthentication"

                    Dim AuthenticationDigestArray() As String = {"DigestAuthentication.[Enabled]", "[DigestAuthentication.Enabled]"}

                    Dim AuthenticationDigestTableName As String = "tblVirDigestAuthentication"

                    Dim AuthenticationClntCertMapArray() As String = {"ClientCertificateMapAuthentication.[Enabled]", "[ClientCertificateMapAuthentication.Enabled]"}

                    Dim AuthenticationClntCertMapTableName As String = "tblVirClntCertMapAuthentication"

                    Dim strAuthenticationAnonymous As String

                    For Each strAuthenticationAnonymous In AuthenticationAnonymousArray
                        If strAuthenticationAnonymous = selectedFieldForFilter Then
                            ' Worked case: "[Directory Name]" becomes
                            ' "AnonymousAuthentication.[Directory Name]", with table text
                            ' "tblVirAnonymousAuthentication AnonymousAuthentication". Either
                            ' Enabled spelling becomes "[AnonymousAuthentication.Enabled]".
                            If Not (selectedFieldForFilter = "AnonymousAuthentication.[Enabled]" Or selectedFieldForFilter = "[AnonymousAuthentication.Enabled]") Then
                                selectedFieldForFilter = "AnonymousAuthentication." & selectedFieldForFilter
                                tableNameForselectedField = AuthenticationAnonymousTableName & " AnonymousAuthentication"
                            Else
                                selectedFieldForFilter = "[AnonymousAuthentication.Enabled]"
                                tableNameForselectedField = AuthenticationAnonymousTableName & " AnonymousAuthentication"
                            End If
                            Exit For
                        End If
                    Next

                    Dim strAuthenticationBasic As String

                    For Each strAuthenticationBasic In AuthenticationBasicArray
                        If strAuthenticationBasic = selectedFieldForFilter Then
                            ' Only "[Default Logon Domain]" takes the prefix branch in this group;
                            ' the two Enabled spellings become "[BasicAuthentication.Enabled]".
                            If Not (selectedFieldForFilter = "BasicAuthentication.[Enabled]" Or selectedFieldForFilter = "[BasicAuthentication.Enabled]") Then
                                selectedFieldForFilter = "BasicAuthentication." & selectedFieldForFilter
                                tableNameForselectedField = AuthenticationBasicTableName & " BasicAuthentication"
                            Else
                                selectedFieldForFilter = "[BasicAuthentication.Enabled]"
                                tableNameForselectedField = AuthenticationBasicTableName & " BasicAuthentication"
                            End If
                            Exit For
                        End If
                    Next

                    Dim strAuthenticationWindows As String

                    ' As at site level, the Windows, digest and client-certificate lists hold only
                    ' Enabled spellings, so their matches always take the Else branch.
                    For Each strAuthenticationWindows In AuthenticationWindowsArray
                        If strAuthenticationWindows = selectedFieldForFilter Then
                            If Not (selectedFieldForFilter = "WindowsAuthentication.[Enabled]" Or selectedFieldForFilter = "[WindowsAuthentication.Enabled]") Then
                                selectedFieldForFilter = "WindowsAuthentication." & selectedFieldForFilter
                                tableNameForselectedField = AuthenticationWindowsTableName & " WindowsAuthentication"
                            Else
                                selectedFieldForFilter = "[WindowsAuthentication.Enabled]"
                                tableNameForselectedField = AuthenticationWindowsTableName & " WindowsAuthentication"
                            End If
                            Exit For
                        End If
                    Next

                    Dim strAuthenticationDigest As String

                    For Each strAuthenticationDigest In AuthenticationDigestArray
                        If strAuthenticationDigest = selectedFieldForFilter Then
                            If Not (selectedFieldForFilter = "DigestAuthentication.[Enabled]" Or selectedFieldForFilter = "[DigestAuthentication.Enabled]") Then
                                selectedFieldForFilter = "DigestAuthentication." & selectedFieldForFilter
                                tableNameForselectedField = AuthenticationDigestTableName & " DigestAuthentication"
                            Else
                                selectedFieldForFilter = "[DigestAuthentication.Enabled]"
                                tableNameForselectedField = AuthenticationDigestTableName & " DigestAuthentication"
                            End If
                            Exit For
                        End If
                    Next

                    Dim strAuthenticationClntCertMap As String

                    For Each strAuthenticationClntCertMap In AuthenticationClntCertMapArray
                        If strAuthenticationClntCertMap = selectedFieldForFilter Then
                            If Not (selectedFieldForFilter = "ClientCertificateMapAuthentication.[Enabled]" Or selectedFieldForFilter = "[ClientCertificateMapAuthentication.Enabled]") Then
                                selectedFieldForFilter = "ClientCertificateMapAuthentication." & selectedFieldForFilter
                                tableNameForselectedField = AuthenticationClntCertMapTableName & " ClientCertificateMapAuthentication"
                            Else
                                selectedFieldForFilter = "[ClientCertificateMapAuthentication.Enabled]"
                                tableNameForselectedField = AuthenticationClntCertMapTableName & " ClientCertificateMapAuthentication"
                            End If
                            Exit For
                        End If
                    Next

                ' Site-level compilation uses three groups: general (alias Gen), Batch and
                ' Behavior. The site-identifying columns belong to the general group.
                Case "Compilation"

                    Dim CompilationGeneralArray() As String = {"[Server name]", "[Web Site Name]", "[Site Index]", "[Code Sub Directories]", "[Default Language]"}

                    Dim CompilationGeneralTableName As String = "tblCompilationGeneral"

                    Dim CompilationBatchArray() As String = {"[Batch Compilations]"}

                    Dim CompilationBatchTableName As String = "tblCompilationBatch"

                    Dim CompilationBehaviorArray() As String = {"[Number of Recompiles]", "[VB DOT NET Strict Compile Option]"}

                    Dim CompilationBehaviorTableName As String = "tblCompilationBehavior"

                    Dim strCompilationGeneral As String

                    For Each strCompilationGeneral In CompilationGeneralArray
                        If strCompilationGeneral = selectedFieldForFilter Then
                            ' Worked case: "[Default Language]" becomes "Gen.[Default Language]",
                            ' with table text "tblCompilationGeneral Gen".
                            selectedFieldForFilter = "Gen." & selectedFieldForFilter
                            tableNameForselectedField = CompilationGeneralTableName & " Gen"
                            Exit For
                        End If
                    Next


                    Dim strCompilationBatch As String

                    For Each strCompilationBatch In CompilationBatchArray
                        If strCompilationBatch = selectedFieldForFilter Then
                            ' The batch list has one entry, so only "[Batch Compilations]" becomes
                            ' "Batch.[Batch Compilations]", with table text "tblCompilationBatch
                            ' Batch".
                            selectedFieldForFilter = "Batch." & selectedFieldForFilter
                            tableNameForselectedField = CompilationBatchTableName & " Batch"
                            Exit For
                        End If
                    Next

                    Dim strCompilationBehavior As String

                    For Each strCompilationBehavior In CompilationBehaviorArray
                        If strCompilationBehavior = selectedFieldForFilter Then
                            ' The ASP tabs also use the alias Behavior, but for a different table.
                            ' The alias alone does not identify the table; the returned table text
                            ' does.
                            selectedFieldForFilter = "Behavior." & selectedFieldForFilter
                            tableNameForselectedField = CompilationBehaviorTableName & " Behavior"
                            Exit For
                        End If
                    Next

                ' Directory-level compilation mirrors the site-level tab, with [Directory Path]
                ' and [Directory Name] in the general list in place of [Web Site Name].
                Case "VirCompilation"

                    Dim CompilationGeneralArray() As String = {"[Server name]", "[Site Index]", "[Directory Path]", "[Directory Name]", "[Code Sub Directories]", "[Default Language]"}

                    Dim CompilationGeneralTableName As String = "tblVirCompilationGeneral"

                    Dim CompilationBatchArray() As String = {"[Batch Compilations]"}

                    Dim CompilationBatchTableName As String = "tblVirCompilationBatch"

                    Dim CompilationBehaviorArray() As String = {"[Number of Recompiles]", "[VB DOT NET Strict Compile Option]"}

                    ' This table name is spelled "Behaviour", unlike the site-level
                    ' "tblCompilationBehavior". The alias stays "Behavior", so the field prefix is
                    ' the same on both tabs.
                    Dim CompilationBehaviorTableName As String = "tblVirCompilationBehaviour"

                    Dim strCompilationGeneral As String

                    For Each strCompilationGeneral In CompilationGeneralArray
                        If strCompilationGeneral = selectedFieldForFilter Then
                            ' Worked case: "[Directory Path]" becomes "Gen.[Directory Path]", with
                            ' table text "tblVirCompilationGeneral Gen".
                            selectedFieldForFilter = "Gen." & selectedFieldForFilter
                            tableNameForselectedField = CompilationGeneralTableName & " Gen"
                            Exit For
                        End If
                    Next


                    Dim strCompilationBatch As String

                    For Each strCompilationBatch In CompilationBatchArray
                        If strCompilationBatch = selectedFieldForFilter Then
                            selectedFieldForFilter = "Batch." & selectedFieldForFilter
                            tableNameForselectedField = CompilationBatchTableName & " Batch"
                            Exit For
                        End If
                    Next

                    Dim strCompilationBehavior As String

                    For Each strCompilationBehavior In CompilationBehaviorArray
                        If strCompilationBehavior = selectedFieldForFilter Then
                            selectedFieldForFilter = "Behavior." & selectedFieldForFilter
                            tableNameForselectedField = CompilationBehaviorTableName & " Behavior"
                            Exit For
                        End If
                    Next

                ' Site-level providers use three groups: roles, users and profile. Each group's
                ' Provider Name column is accepted in two spellings, handled the same way as the
                ' Enabled columns on the authentication tabs. The roles group also carries the
                ' site-identifying columns.
                Case "Providers"

                    Dim ProvidersRolesArray() As String = {"[Server name]", "[Web Site Name]", "[Site Index]", "DotNetRoles.[Provider Name]", "[DotNetRoles.Provider Name]"}

                    Dim ProvidersRolesTableName As String = "tblDotNetRolesProvider"

                    Dim ProvidersUsersArray() As String = {"DotNetUsers.[Provider Name]", "[DotNetUsers.Provider Name]"}

                    Dim ProvidersUsersTableName As String = "tblDotNetUsersProvider"

                    Dim ProvidersProfileArray() As String = {"DotNetProfile.[Provider Name]", "[DotNetProfile.Provider Name]"}

                    Dim ProvidersProfileTableName As String = "tblDotNetProfileProvider"

                    Dim strProvidersRoles As String

                    For Each strProvidersRoles In ProvidersRolesArray
                        If strProvidersRoles = selectedFieldForFilter Then
                            ' The site columns take the prefix branch. Worked case: "[Site Index]"
                            ' becomes "DotNetRoles.[Site Index]", with table text
                            ' "tblDotNetRolesProvider DotNetRoles".
                            If Not (selectedFieldForFilter = "DotNetRoles.[Provider Name]" Or selectedFieldForFilter = "[DotNetRoles.Provider Name]") Then
                                selectedFieldForFilter = "DotNetRoles." & selectedFieldForFilter
                                tableNameForselectedField = ProvidersRolesTableName & " DotNetRoles"
                            Else
                                ' Worked case: "DotNetRoles.[Provider Name]" and
                                ' "[DotNetRoles.Provider Name]" both come back as
                                ' "[DotNetRoles.Provider Name]".
                                selectedFieldForFilter = "[DotNetRoles.Provider Name]"
                                tableNameForselectedField = ProvidersRolesTableName & " DotNetRoles"
                            End If
                            Exit For
                        End If
                    Next

                    Dim strProvidersUsers As String

                    ' The users and profile lists hold only their two Provider Name spellings, so
                    ' every match in them takes the Else branch.
                    For Each strProvidersUsers In ProvidersUsersArray
                        If strProvidersUsers = selectedFieldForFilter Then
                            If Not (selectedFieldForFilter = "DotNetUsers.[Provider Name]" Or selectedFieldForFilter = "[DotNetUsers.Provider Name]") Then
                                selectedFieldForFilter = "DotNetUsers." & selectedFieldForFilter
                                tableNameForselectedField = ProvidersUsersTableName & " DotNetUsers"
                            Else
                                ' Worked case: "DotNetUsers.[Provider Name]" comes back as
                                ' "[DotNetUsers.Provider Name]", with table text
                                ' "tblDotNetUsersProvider DotNetUsers".
                                selectedFieldForFilter = "[DotNetUsers.Provider Name]"
                                tableNameForselectedField = ProvidersUsersTableName & " DotNetUsers"
                            End If
                            Exit For
                        End If
                    Next

                    Dim strProvidersProfile As String

                    For Each strProvidersProfile In ProvidersProfileArray
                        If strProvidersProfile = selectedFieldForFilter Then
                            If Not (selectedFieldForFilter = "DotNetProfile.[Provider Name]" Or selectedFieldForFilter = "[DotNetProfile.Provider Name]") Then
                                selectedFieldForFilter = "DotNetProfile." & selectedFieldForFilter
                                tableNameForselectedField = ProvidersProfileTableName & " DotNetProfile"
                            Else
                                selectedFieldForFilter = "[DotNetProfile.Provider Name]"
                                tableNameForselectedField = ProvidersProfileTableName & " DotNetProfile"
                            End If
                            Exit For
                        End If
                    Next

                ' Directory-level providers mirror the site-level tab with Vir tables. The roles
                ' list has the directory columns in place of [Web Site Name].
                Case "VirProviders"

                    Dim ProvidersRolesArray() As String = {"[Server name]", "[Site Index]", "[Directory Path]", "[Directory Name]", "DotNetRoles.[Provider Name]", "[DotNetRoles.Provider Name]"}

                    Dim ProvidersRolesTableName As String = "tblVirDotNetRolesProvider"

                    Dim ProvidersUsersArray() As String = {"DotNetUsers.[Provider Name]", "[DotNetUsers.Provider Name]"}

                    Dim ProvidersUsersTableName As String = "tblVirDotNetUsersProvider"

                    Dim ProvidersProfileArray() As String = {"DotNetProfile.[Provider Name]", "[DotNetProfile.Provider Name]"}

                    Dim ProvidersProfileTableName As String = "tblVirDotNetProfileProvider"

                    Dim strProvidersRoles As String

                    For Each strProvidersRoles In ProvidersRolesArray
                        If strProvidersRoles = selectedFieldForFilter Then
                            If Not (selectedFieldForFilter = "DotNetRoles.[Provider Name]" Or selectedFieldForFilter = "[DotNetRoles.Provider Name]") Then
                                ' Worked case: "[Directory Name]" becomes "DotNetRoles.[Directory
                                ' Name]", with table text "tblVirDotNetRolesProvider DotNetRoles".
                                selectedFieldForFilter = "DotNetRoles." & selectedFieldForFilter
                                tableNameForselectedField = ProvidersRolesTableName & " DotNetRoles"
                            Else
                                selectedFieldForFilter = "[DotNetRoles.Provider Name]"
                                tableNameForselectedField = ProvidersRolesTableName & " DotNetRoles"
                            End If
                            Exit For
                        End If
                    Next

                    Dim strProvidersUsers As String

                    For Each strProvidersUsers In ProvidersUsersArray
                        If strProvidersUsers = selectedFieldForFilter Then
                            If Not (selectedFieldForFilter = "DotNetUsers.[Provider Name]" Or selectedFieldForFilter = "[DotNetUsers.Provider Name]") Then
                                selectedFieldForFilter = "DotNetUsers." & selectedFieldForFilter
                                tableNameForselectedField = ProvidersUsersTableName & " DotNetUsers"
                            Else
                                selectedFieldForFilter = "[DotNetUsers.Provider Name]"
                                tableNameForselectedField = ProvidersUsersTableName & " DotNetUsers"
                            End If
                            Exit For
                        End If
                    Next

                    Dim strProvidersProfile As String

                    For Each strProvidersProfile In ProvidersProfileArray
                        If strProvidersProfile = selectedFieldForFilter Then
                            If Not (selectedFieldForFilter = "DotNetProfile.[Provider Name]" Or selectedFieldForFilter = "[DotNetProfile.Provider Name]") Then
                                selectedFieldForFilter = "DotNetProfile." & selectedFieldForFilter
                                tableNameForselectedField = ProvidersProfileTableName & " DotNetProfile"
                            Else
                                selectedFieldForFilter = "[DotNetProfile.Provider Name]"
                                tableNameForselectedField = ProvidersProfileTableName & " DotNetProfile"
                            End If
                            Exit For
                        End If
                    Next

                ' Recycling settings are keyed by server and application pool, not by site. The
                ' general list has [Application Pool Name] and no site or directory columns. The
                ' groups are Gen, PeriodicRestart and EventLog.
                Case "Recycling"

                    Dim RecyclingGeneralArray() As String = {"[Server name]", "[Application Pool Name]", "[Disable Recycling for Configuration Changes]"}

                    Dim RecyclingGeneralTableName As String = "tblRecycleGeneral"

                    Dim RecyclingPeriodicArray() As String = {"[Private Memory Limit (KB)]", "[Virtual Memory Limit (KB)]", "[Request Limit]"}

                    Dim RecyclingPeriodicTableName As String = "tblPeriodicRestart"

                    Dim RecyclingEventLogArray() As String = {"[Isapi Reported Unhealthy]", "[Virtual Memory Limit Exceeded]"}

                    Dim RecyclingEventLogTableName As String = "tblRecycleEventLog"

                    ' These loop variables reuse the names from the providers tabs but walk the
                    ' recycling lists declared just above.
                    Dim strProvidersRoles As String

                    For Each strProvidersRoles In RecyclingGeneralArray
                        If strProvidersRoles = selectedFieldForFilter Then
                            ' Worked case: "[Application Pool Name]" becomes "Gen.[Application
                            ' Pool Name]", with table text "tblRecycleGeneral Gen".
                            selectedFieldForFilter = "Gen." & selectedFieldForFilter
                            tableNameForselectedField = RecyclingGeneralTableName & " Gen"
                            Exit For
                        End If
                    Next

                    Dim strProvidersUsers As String

                    For Each strProvidersUsers In RecyclingPeriodicArray
                        If strProvidersUsers = selectedFieldForFilter Then
                            ' Worked case: "[Request Limit]" becomes "PeriodicRestart.[Request
                            ' Limit]", with table text "tblPeriodicRestart PeriodicRestart".
                            selectedFieldForFilter = "PeriodicRestart." & selectedFieldForFilter
                            tableNameForselectedField = RecyclingPeriodicTableName & " PeriodicRestart"
                            Exit For
                        End If
                    Next

                    Dim strProvidersProfile As String

                    For Each strProvidersProfile In RecyclingEventLogArray
                        If strProvidersProfile = selectedFieldForFilter Then
                            ' Worked case: "[Isapi Reported Unhealthy]" becomes "EventLog.[Isapi
                            ' Reported Unhealthy]", with table text "tblRecycleEventLog EventLog".
                            selectedFieldForFilter = "EventLog." & selectedFieldForFilter
                            tableNameForselectedField = RecyclingEventLogTableName & " EventLog"
                            Exit For
                        End If
                    Next
            End Select

            ' The return value is either the rewritten field or the input unchanged when no list
            ' matched. The return alone does not show which; a caller must compare it with the
            ' input or look at tableNameForselectedField.
            Return selectedFieldForFilter
        Catch exp As Exception
            ' The log entry records the source "Database", the name of this method obtained
            ' through reflection, and the exception message. The ByRef table argument is not reset
            ' here and may already have been assigned.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", MethodBase.GetCurrentMethod.Name, exp.Message)
            Return String.Empty
        End Try

    End Function

End Class
