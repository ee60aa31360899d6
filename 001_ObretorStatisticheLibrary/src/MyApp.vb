' Keeps application-wide state in shared members: a lazily built title and working directory, the
' temp and log folders, the logger and the settings. Initialize must run first. It derives the
' folders from the working directory and creates them, swaps the placeholder logger for a file
' logger when the log folder exists, then loads settings. Any exception in that sequence is logged
' and leaves Initialized False, so callers can check it before using AppSettings, which may still
' be Nothing if the failure came before its construction.
Imports System.IO
Imports Obretor.Net.Tools.SDK.Core
Imports Obretor.Net.Tools.SDK.Core.Logging

MustInherit Class MyApp

    Public Const APPLICATION_TITLE As String = "Statistiche"

    Private Shared _AppSettings As AppSettings
    Private Shared _Initialized As Boolean = False

    Private Shared _ObretorTempDirPath As String = ""
    Private Shared _AppTempDirPath As String = ""

    Private Shared _LogsDirPath As String = ""

    Private Shared _AppWorkingDirectory As String = Nothing

    Private Shared _FullAppTitle As String = Nothing

    Private Shared _Logs As IGenericLoggingService = New NullSingleFileLoggingService


    Public Shared ReadOnly Property FullAppTitle As String
        Get

            If String.IsNullOrEmpty(_FullAppTitle) Then

                _FullAppTitle = String.Format("{0} v.{1}.{2}.{3}.{4}", APPLICATION_TITLE,
                                                                       My.Application.Info.Version.Major,
                                                                       My.Application.Info.Version.Minor,
                                                                       My.Application.Info.Version.Build,
                                                                       My.Application.Info.Version.Revision)

            End If

            Return _FullAppTitle

        End Get
    End Property

    ''' <summary>
    ''' Returns False, so AppWorkingDirectory always takes the executable's folder rather than the
    ''' current directory.
    ''' </summary>
    Public Shared ReadOnly Property DebugModeEnabled As Boolean
        Get
            Return False
        End Get
    End Property

    Public Shared ReadOnly Property Initialized As Boolean
        Get
            Return MyApp._Initialized
        End Get
    End Property

    Public Shared ReadOnly Property ObretorTempDirPath As String
        Get
            Return _ObretorTempDirPath
        End Get
    End Property

    Public Shared ReadOnly Property AppTempDirPath As String
        Get
            Return _AppTempDirPath
        End Get
    End Property

    Public Shared ReadOnly Property Logs As IGenericLoggingService
        Get
            ' The lock is taken on the current logger instance itself, which Initialize replaces.
            SyncLock _Logs
                Return _Logs
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Resolved on first read and cached for the rest of the process.
    ''' </summary>
    Public Shared ReadOnly Property AppWorkingDirectory As String
        Get
            If String.IsNullOrEmpty(_AppWorkingDirectory) Then
                If MyApp.DebugModeEnabled Then
                    _AppWorkingDirectory = Environment.CurrentDirectory
                Else
                    _AppWorkingDirectory = My.Application.Info.DirectoryPath
                End If
            End If
            Return _AppWorkingDirectory
        End Get
    End Property

    Public Shared ReadOnly Property AppSettings As AppSettings
        Get
            Return _AppSettings
        End Get
    End Property

    Public Shared Sub Initialize()

        MyApp._Initialized = False

        Try

            MyApp._Logs = New NullSingleFileLoggingService

            'Init Paths
            InitializePaths()

            'Init Logs
            If Directory.Exists(_LogsDirPath) Then
                MyApp._Logs = SingleFileLoggingService.GetNew(_LogsDirPath, APPLICATION_TITLE, ".log")
                ' Passes a limit of 2 gigabytes to the logger's size-based cleaning.
                CType(MyApp._Logs, SingleFileLoggingService).CleanOnFileSizeReached(2, SingleFileLoggingService.FileSizeFormats.GigaByte)
            End If

            'Init App Setting
            _AppSettings = New AppSettings

            _AppSettings.Load()

            MyApp._Initialized = True

        Catch ex As Exception
            If _Logs IsNot Nothing Then _Logs.AppendError(ex.ToString)
            MyApp._Initialized = False
        End Try

    End Sub

    Public Shared Sub Dispose()

    End Sub

    Private Shared Sub InitializePaths()

        ' Temp sits beside the working directory: for C:\obretor\stat this gives C:\obretor\Temp,
        ' then C:\obretor\Temp\Statistiche, and logs go in C:\obretor\stat\Log\Tools. A working
        ' directory at a drive root has no parent, and the resulting exception is caught by
        ' Initialize.
        _ObretorTempDirPath = PathsUtils.CombineWinPath(Directory.GetParent(MyApp.AppWorkingDirectory).FullName, "Temp")

        _AppTempDirPath = PathsUtils.CombineWinPath(_ObretorTempDirPath, APPLICATION_TITLE)

        _LogsDirPath = PathsUtils.CombineWinPath(MyApp.AppWorkingDirectory, "Log\Tools")

        If Not Directory.Exists(_LogsDirPath) Then
            Directory.CreateDirectory(_LogsDirPath)
        End If

        ' CreateDirectory also builds missing parents, so this creates the shared Temp folder as
        ' well.
        If Not Directory.Exists(_AppTempDirPath) Then
            Directory.CreateDirectory(_AppTempDirPath)
        End If

    End Sub

    ''' <summary>
    ''' The three message helpers differ only in their icon.
    ''' </summary>
    Public Shared Sub ShowMessage(ByVal msg As String)
        System.Windows.Forms.MessageBox.Show(msg, FullAppTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public Shared Sub ShowAlertMessage(ByVal msg As String)
        System.Windows.Forms.MessageBox.Show(msg, FullAppTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Public Shared Sub ShowErrorMessage(ByVal msg As String)
        System.Windows.Forms.MessageBox.Show(msg, FullAppTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    
End Class
