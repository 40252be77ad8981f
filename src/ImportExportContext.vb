' Starts the application and prepares its shared state before any form appears. Main reads an
' optional debug switch, sets up text rendering and error hooks, then builds ImportExportContext
' and runs the message loop on it. The context's constructor reads settings and paths from the
' registry into module-level globals, falling back to machine-wide values or defaults and writing
' them back to the user hive, and it creates the data, log and debug folders. It then shows the
' main form, which SetMenu later relies on through the global gfrmMain.
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports SMTCommon
Imports Microsoft.Win32
Imports System.Runtime.ExceptionServices
Imports System.IO

Module modGlobal
    Private Const mName As String = "modGlobal"

    Friend Const gcstrFamily As String = ""

    ''' <summary>
    ''' These stay Nothing until code assigns them; the constructor below sets gfrmMain, so SetMenu
    ''' must not run before the main form exists.
    ''' </summary>
    Friend gfrmMain As frmMain = Nothing
    Friend gfrmExport As frmExport = Nothing
    Friend gfrmImport As frmImport = Nothing

    '---------------------------------------------------------
    'SetMenu
    '
    'Purpose:
    '   Remove the disable/enable code from each screen and do it here for all screens.
    '---------------------------------------------------------
    Friend Sub SetMenu(ByVal disable As Boolean)
        ' True turns off both the Export and Import menu items on the main form, and False turns
        ' both back on.
        If disable Then
            gfrmMain.mnuExport.Enabled = False
            gfrmMain.mnuImport.Enabled = False
        Else
            gfrmMain.mnuExport.Enabled = True
            gfrmMain.mnuImport.Enabled = True
        End If
    End Sub
End Module

Public Class ImportExportContext
    Inherits ApplicationContext
    Friend Sub New()
        Dim objRegistry As New clsRegistry
        Dim objMachineRegistry As New clsRegistry
        Dim fiFileInfo As FileInfo = Nothing
        Try
            gblnIsInitializing = True

            gstrApplicationName = Application.ProductName
            gstrApplicationVersion = Application.ProductVersion
            gstrStartupPath = Application.StartupPath & "\"

            gstrApplicationKey = "Software\Ixdara\" & gstrApplicationName
            gstrCommonKey = "Software\Ixdara\SMT Common"

            'Check for IP Address list and convert from INI if needed.
            objRegistry.ClassKey = RegistryHive.CurrentUser
            ' The application key, the common key and its IPList subkey are created when missing,
            ' so the reads and writes that follow always have a key to use.
            With objRegistry
                .SectionKey = gstrApplicationKey
                If .KeyExists = False Then
                    .CreateSectionKey()
                End If
                .SectionKey = gstrCommonKey
                If .KeyExists = False Then
                    .CreateSectionKey()
                End If
                .SectionKey = gstrCommonKey & "\IPList"
                If .KeyExists = False Then
                    .CreateSectionKey()
                End If
                .ValueKey = "IP0"
                ' A missing or empty IP0 entry is taken to mean the IP list has never been filled.
                If String.IsNullOrEmpty(.KeyStringValue) Then
                    ConvertINIInfo()
                End If

                .ClassKey = RegistryHive.CurrentUser
                .SectionKey = gstrApplicationKey
                ' The per-user value wins. Without one, a machine-wide value is copied into the
                ' user hive so the next start finds it there. If neither exists, gstrUserDataPath
                ' stays empty and the default folder below is used.
                .ValueKey = "LastExportPath"
                If .ValueExists = False Then
                    objMachineRegistry.ClassKey = RegistryHive.LocalMachine
                    With objMachineRegistry
                        .SectionKey = gstrApplicationKey
                        .ValueKey = "LastExportPath"
                        If .ValueExists Then
                            objRegistry.KeyStringValue = .KeyStringValue
                            gstrUserDataPath = objRegistry.KeyStringValue
                        End If
                    End With
                Else
                    gstrUserDataPath = .KeyStringValue
                End If

                ' This uses the same fallback as LastExportPath. Only the value 1 means shared,
                ' and when neither hive has the value, 0 is written to the user hive.
                .ValueKey = "SharedData"
                If .ValueExists = False Then
                    objMachineRegistry.ClassKey = RegistryHive.LocalMachine
                    With objMachineRegistry
                        .SectionKey = gstrApplicationKey
                        .ValueKey = "SharedData"
                        If .ValueExists Then
                            objRegistry.KeyIntegerValue = .KeyIntegerValue
                            gblnSharedData = (objRegistry.KeyIntegerValue = 1)
                        Else
                            gblnSharedData = False
                            objRegistry.KeyIntegerValue = 0
                        End If
                    End With
                Else
                    gblnSharedData = (.KeyIntegerValue = 1)
                End If

                ' Shared data goes under the common Documents folder and private data under the
                ' user's Documents. The chosen path is stored as LastExportPath so later starts
                ' read it directly.
                If String.IsNullOrEmpty(gstrUserDataPath) Then
                    'lets go find the new default folders
                    If gblnSharedData Then
                        gstrUserDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\Ixdara\" & "\" & gstrApplicationName & "\"
                    Else
                        gstrUserDataPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Ixdara\" & "\" & gstrApplicationName & "\"
                    End If

                    objRegistry.ValueKey = "LastExportPath"
                    objRegistry.KeyStringValue = gstrUserDataPath
                    If Directory.Exists(gstrUserDataPath) = False Then
                        Directory.CreateDirectory(gstrUserDataPath)
                    End If
                End If

                gstrAppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Ixdara\" & gstrApplicationName & "\"

                If Directory.Exists(gstrAppDataPath) = False Then
                    Directory.CreateDirectory(gstrAppDataPath)
                End If

                gstrErrorLogPath = gstrAppDataPath & "Error Logs\"

                ' Days counts whole days, so a log last accessed 30 days and 20 hours ago is kept,
                ' while one accessed 31 days ago is deleted.
                If Directory.Exists(gstrErrorLogPath) Then
                    For Each strFile As String In Directory.GetFiles(gstrErrorLogPath)
                        fiFileInfo = New FileInfo(strFile)

                        If Date.Now.Subtract(fiFileInfo.LastAccessTime).Days > 30 Then
                            File.Delete(strFile)
                        End If
                    Next
                Else
                    Directory.CreateDirectory(gstrErrorLogPath)
                End If

                gstrDebugFilesPath = gstrAppDataPath & "Debug\"

                If Directory.Exists(gstrDebugFilesPath) = False Then
                    Directory.CreateDirectory(gstrDebugFilesPath)
                End If

                gstrTraceFileName = gstrDebugFilesPath & "TraceData.txt"

                ' The trace file is cleared on every start, so it holds at most one session. It is
                ' only written when Main has set gblnDebugMode before building this context.
                If File.Exists(gstrTraceFileName) Then
                    File.Delete(gstrTraceFileName)
                End If

                If gblnDebugMode Then
                    Using objStreamWriter As New StreamWriter(gstrTraceFileName, True)
                        objStreamWriter.WriteLine("NEW SESSION: (" & gstrApplicationName & ") " & Date.Now.ToString)
                        objStreamWriter.WriteLine(gcstrCrLf)
                    End Using
                End If

                'Get background image index
                .SectionKey = gstrApplicationKey
                .ValueKey = "BackgroundColor"
                ' A missing setting is written as Random first, so the cast below always reads a
                ' stored value.
                If .ValueExists = False Then
                    .KeyIntegerValue = enuColorIndex.Random
                End If
                genuBackgroundImageIndex = CType(.KeyIntegerValue, enuColorIndex)

                'Get Default SuperSize State
                .ValueKey = "SuperSize"
                ' SuperSize defaults to on (1) and is stored, so later starts read the saved
                ' choice.
                If .ValueExists = False Then
                    .KeyIntegerValue = 1
                End If
                gblnSuperSize = (.KeyIntegerValue = 1)
            End With

            gfrmMain = New frmMain
            gfrmMain.Show()

        Catch oApEx As ApplicationException
            DisplayMessage(oApEx.Message, "Startup Aborted", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Throw
        Catch ex As Exception
            ExceptionDispatchInfo.Capture(ex).Throw()
        End Try
    End Sub
End Class

Public Module modStartUp

    <STAThread>
    Friend Sub Main(ByVal args() As String)
        Dim oUnhandledErrorHandler As UnHandledErrorHandler = New UnHandledErrorHandler

        Try
            ' Only the first argument is checked, case-insensitively, so "/DEBUG" or "-debugmode"
            ' both turn on debug mode.
            If args.Length > 0 Then
                If args(0).ToLower.Contains("debug") Then
                    gblnDebugMode = True
                End If
            End If
            ' These calls come before any form is created, because compatible text rendering
            ' cannot be changed once a window exists.
            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)

            ' This hook is attached before the context is built. The thread-exception hook is only
            ' attached afterwards, so it covers UI errors raised during the message loop.
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf oUnhandledErrorHandler.OnUnhandledException

            Dim ieContext As New ImportExportContext 'this creates the startup form

            AddHandler Application.ThreadException, AddressOf oUnhandledErrorHandler.OnThreadException

            Application.Run(ieContext)
        Catch Ex As Exception
            oUnhandledErrorHandler.ProcessUnhandledException(Ex)
        Finally
            Application.Exit()
        End Try
    End Sub
End Module
