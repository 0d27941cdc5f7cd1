' View model for the application window. Its constructor first routes Trace output to a log file,
' then loads settings through SettingsView, then builds commands that open the log file or its
' folder. Last, it lists installed PCDLRN versions. Each version is found from an
' HKEY_CLASSES_ROOT ProgID, resolved through its CLSID to a LocalServer32 executable path, and
' kept only if that file exists. The version's folder name goes into a binding list, which is
' copied into an observable collection exposed through its default collection view. An exception
' anywhere in the constructor is shown in a message box, and the steps after it do not run.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Data
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32

Namespace ViewModel
    Public Class AppWindowView
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Shared properties are initialized in declaration order, so DIAppFolder must stay above
        ''' LogFile and SettingsFile, which are built from it. The folder itself is only created by
        ''' CreateLogfile or SettingsView.
        ''' </summary>
        Public Shared Property DIAppFolder As DirectoryInfo = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\Hexagon\ConvertTactileToLaser")
        Public Shared Property LogFile As String = DIAppFolder.FullName + "\Logfile.txt"
        Public Shared Property SettingsFile As String = DIAppFolder.FullName + "\Settings.txt"

        Public Property InstalledPCDVersionList As List(Of clsPCDVersion)
        ''' <summary>
        ''' Holds one display name per entry of InstalledPCDVersionList, in the same order, so an
        ''' index into one list points to the matching entry in the other.
        ''' </summary>
        Public Property PCDVersionBindingList As BindingList(Of String)
        ''' <summary>
        ''' Filled once in the constructor as a copy of PCDVersionBindingList, so later changes to
        ''' the binding list do not appear here.
        ''' </summary>
        Private _PCDVersionsObservableCollection As ObservableCollection(Of String)
        Private _PCDVersionsListCollectionView As ListCollectionView
        Public ReadOnly Property PCDVersionsObservableCollection As ObservableCollection(Of String)
            Get
                Return _PCDVersionsObservableCollection
            End Get
        End Property

        ''' <summary>
        ''' This is the default view WPF shares with every control bound to the same collection, so
        ''' its current item, sorting and filtering apply to all of them.
        ''' </summary>
        Public ReadOnly Property PCDVersionsListCollectionView As ListCollectionView
            Get
                Return _PCDVersionsListCollectionView
            End Get
        End Property
        Public Property UserName As String = "John Smith"
        Public Property SettingsView As SettingsView
        Private _LogfileOpenFileCommand As RelayCommand
        Private _LogfileOpenFolderCommand As RelayCommand
        Public ReadOnly Property LogfileOpenFileCommand As RelayCommand
            Get
                Return _LogfileOpenFileCommand
            End Get
        End Property
        Public ReadOnly Property LogfileOpenFolderCommand As RelayCommand
            Get
                Return _LogfileOpenFolderCommand
            End Get
        End Property

        ''' <summary>
        ''' Starts as True. The setter raises PropertyChanged on every assignment, even when the
        ''' value does not change.
        ''' </summary>
        Protected _IsChecked As Boolean = True
        Public Property IsChecked As Boolean
            Get
                Return _IsChecked
            End Get
            Set(ByVal value As Boolean)
                _IsChecked = value
                OnPropertyChanged("IsChecked")
            End Set
        End Property


        ''' <summary>
        ''' Order matters: the log listener is registered first, so later Trace output from this run
        ''' lands in the file.
        ''' </summary>
        Public Sub New()
            Try
                CreateLogfile()
                Me.SettingsView = New SettingsView(SettingsFile)

                ' Both lambdas ignore the command parameter and always act on the shared LogFile
                ' path.
                _LogfileOpenFileCommand = New RelayCommand(Sub(p) OpenFile(LogFile))
                _LogfileOpenFolderCommand = New RelayCommand(Sub(p) OpenFolder(LogFile))

                'Lese installierte PCDVersionen ein
                InstalledPCDVersionList = Get_AllInstalledValidPCDVersionsFrom_HKEY_CLASSES_ROOT()
                For Each curPCDVers As clsPCDVersion In InstalledPCDVersionList
                    ' Example: "C:\Apps\Meas\2019 R2\PCDLRN.exe" gives "C:\Apps\Meas\2019 R2", and
                    ' the last segment "2019 R2" is shown. The file name is removed in any case.
                    Dim versionFolder As String = Replace(curPCDVers.VersionFullPath, "\PCDLRN.exe", "", Compare:=CompareMethod.Text)
                    Dim pathSegments() As String = versionFolder.Split("\")
                    Dim versionName As String = pathSegments.Last

                    ' The list is created lazily inside the loop. The check after the loop ensures
                    ' that an empty list, not Nothing, is wrapped when no version was found.
                    If PCDVersionBindingList Is Nothing Then PCDVersionBindingList = New BindingList(Of String)
                    PCDVersionBindingList.Add(versionName)
                Next

                If PCDVersionBindingList Is Nothing Then PCDVersionBindingList = New BindingList(Of String)
                _PCDVersionsObservableCollection = New ObservableCollection(Of String)(PCDVersionBindingList)
                ' TryCast yields Nothing if the default view is not a ListCollectionView. WPF
                ' normally creates a ListCollectionView for an IList source such as
                ' ObservableCollection.
                _PCDVersionsListCollectionView = TryCast(CollectionViewSource.GetDefaultView(PCDVersionsObservableCollection), ListCollectionView)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "AppWindowView - Sub New()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' FileMode.Create truncates any existing log, so the file holds only the current run. The
        ''' inner handler swallows failures to open the stream, so the application continues without
        ''' file logging instead of showing an error.
        ''' </summary>
        Private Sub CreateLogfile()
            Try
                If DIAppFolder.Exists = False Then DIAppFolder.Create()

                Dim fiLogfile = New FileInfo(LogFile)
                Try
                    ' The stream is never closed here. It stays open for the life of the process,
                    ' written through the listener, and AutoFlush pushes each Trace write straight
                    ' to disk.
                    Dim fsLogfile As FileStream = New FileStream(LogFile, FileMode.Create)
                    Dim listener As TextWriterTraceListener = New TextWriterTraceListener(fsLogfile)
                    Trace.Listeners.Add(listener)
                    Trace.AutoFlush = True
                Catch ex As Exception

                End Try
            Catch ex As Exception
                MessageBox.Show(ex.Message, "MainViewModel - Sub CreateLogfile()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Reads the installed PCDMIS-versions from the registry
        ''' and keeps those whose PCDLRN.exe exists
        ''' </summary>
        ''' <returns>List With Installed PCDMIS-Versions</returns>
        Public Function Get_AllInstalledValidPCDVersionsFrom_HKEY_CLASSES_ROOT() As List(Of clsPCDVersion)
            ' Stays Nothing when the outer handler catches an exception, so callers get Nothing
            ' rather than a partial list.
            Dim functionReturnValue As List(Of clsPCDVersion) = Nothing
            Try
                Dim list As New List(Of clsPCDVersion)

                ' Only the direct subkey names of HKCR are read, and results are added in the
                ' order the registry returns them.
                Dim keyNames As String() = My.Computer.Registry.ClassesRoot.GetSubKeyNames()

                For Each itemName As String In keyNames
                    ' Only keys like "PCDLRN.Application.14.0" are considered, in any case as the
                    ' registry itself ignores it; lfitemName becomes "14.0".
                    If (Not itemName.StartsWith("PCDLRN.Application.", StringComparison.OrdinalIgnoreCase)) Then
                        Continue For
                    End If

                    Dim lfitemName = Replace(itemName, "PCDLRN.Application.", "", Compare:=CompareMethod.Text)

                    ' The default value of the ProgID's CLSID subkey holds the class GUID string,
                    ' which is read just below.
                    Dim lfRegKey = My.Computer.Registry.ClassesRoot.OpenSubKey(itemName & "\CLSID", False)
                    If lfRegKey Is Nothing Then
                        Continue For
                    End If

                    ' GetValue("") returns Nothing when the default value is unset, and
                    ' IsNullOrEmpty treats that the same as an empty string.
                    Dim CLSID As String = lfRegKey.GetValue("")
                    lfRegKey.Close()
                    If String.IsNullOrEmpty(CLSID) Then
                        Continue For
                    End If

                    ' The class is looked up under HKLM\SOFTWARE\Classes, not HKCR, so a class
                    ' registered only per user is skipped. This key is checked for existence only
                    ' and is closed at once.
                    Dim classKey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\CLSID\" & CLSID, False)
                    If classKey Is Nothing Then
                        Continue For
                    End If
                    classKey.Close()

                    ' The default value of LocalServer32 is the command line Windows uses to start
                    ' the out-of-process COM server.
                    Dim localServerKey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\CLSID\" & CLSID & "\LocalServer32", False)
                    If localServerKey Is Nothing Then
                        Continue For
                    End If

                    Dim LocalServer32 As String = localServerKey.GetValue("")
                    localServerKey.Close()
                    If String.IsNullOrEmpty(LocalServer32) Then
                        Continue For
                    End If

                    If LocalServer32.ToLower.Contains("pcdlrn.exe") Then
                        ' Example: "\"C:\Apps\PCDLRN.exe\" /Automation" loses its quotes.
                        ' "pcdlrn.exe" is then found at index 8, and Left takes 8+10=18
                        ' characters, leaving "C:\Apps\PCDLRN.exe".
                        If LocalServer32.Contains("""") Then LocalServer32 = LocalServer32.Replace("""", "")
                        ' Switches after the executable, such as /Automation, are not part of its path.
                        LocalServer32 = Left(LocalServer32, LocalServer32.ToLower.IndexOf("pcdlrn.exe") + Len("pcdlrn.exe"))

                        ' An invalid path makes the FileInfo constructor throw. The outer handler
                        ' catches it, so the whole result becomes Nothing, not just this entry.
                        Dim fiPCDLRNx64 As New FileInfo(LocalServer32)
                        If fiPCDLRNx64 Is Nothing Then Continue For
                        If fiPCDLRNx64.Exists Then 'Verzeichnis mit PCDMIS-Version enthält PCDLRN.exe
                            Dim itemPCDVer As New clsPCDVersion
                            itemPCDVer.VersionFullPath = fiPCDLRNx64.FullName
                            ' VersionNumber is the ProgID suffix, such as "14.0". The display name
                            ' built in the constructor comes from the install folder instead.
                            itemPCDVer.VersionNumber = lfitemName
                            list.Add(itemPCDVer)
                        End If
                    End If
                Next
                functionReturnValue = list
                Return functionReturnValue

            Catch ex As Exception
                MessageBox.Show(ex.Message, "PCDInfo - Get_AllInstalledValidPCDVersionsFrom_HKEY_CLASSES_ROOT()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally

            End Try
            Return functionReturnValue
        End Function
        ''' <summary>
        ''' Trace.Flush runs first so pending log lines reach the file before it opens. The file
        ''' opens only if it exists, in the program Windows associates with it through the shell.
        ''' ErrorDialog lets Windows show its own dialog if the start fails.
        ''' </summary>
        Private Sub OpenFile(_Filename As String)
            Try
                Trace.Flush()

                Dim fiFilename = New FileInfo(_Filename)
                If fiFilename Is Nothing Then Exit Sub

                If fiFilename.Exists Then
                    Dim info As ProcessStartInfo = New ProcessStartInfo()
                    info.ErrorDialog = True
                    info.FileName = fiFilename.FullName
                    info.UseShellExecute = True
                    Process.Start(info)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "MainViewModel - Sub OpenFile()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Opens the directory containing the given file through the shell, normally in Explorer.
        ''' Nothing happens unless the file itself exists, even if the folder does.
        ''' </summary>
        Private Sub OpenFolder(_Filename As String)
            Try
                Dim fiLog = New FileInfo(_Filename)
                If fiLog Is Nothing Then Exit Sub

                If fiLog.Exists Then
                    Dim info As ProcessStartInfo = New ProcessStartInfo()
                    info.ErrorDialog = True
                    info.FileName = fiLog.DirectoryName
                    info.UseShellExecute = True
                    Process.Start(info)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "MainViewModel - Sub OpenFolder()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub
#Region "Property Changed Event"
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
#End Region
    End Class
End Namespace
