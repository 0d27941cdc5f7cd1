' Stand-in for the host's installer: "PCDLRN.exe /regserver [probe folder]" registers the stand-in's
' host versions the way the converter looks for them, run from the folder the converter is started
' in. Per version: HKEY_CLASSES_ROOT\<ProgId>\CLSID, the class's LocalServer32 (a PCDLRN.exe that
' exists at the relative path Hosts\<version>\PCDLRN.exe), the language.dat (EN) that the
' converter reads for that version, and the settings SettingsHandler reads: the probe search
' folder (default: the folder Probes here) and the search order.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Namespace PCDLRN

    Public Module Install
        Friend Const SettingsKey As String = "SOFTWARE\PCDLRN\"

        Public Function Main(args As String()) As Integer
            If args.Length = 0 OrElse args(0).ToLowerInvariant() <> "/regserver" Then
                Console.WriteLine("Usage: PCDLRN.exe /regserver [probe folder]")
                Return 1
            End If
            Register(If(args.Length > 1, args(1), Path.Combine(Environment.CurrentDirectory, "Probes")))
            Return 0
        End Function

        Private Sub Register(probeFolder As String)
            If probeFolder <> "" Then Directory.CreateDirectory(probeFolder)
            For Each type In GetType(Install).Assembly.GetTypes().Where(Function(t) t.IsSubclassOf(GetType(Application)))
                Dim progId = type.GetCustomAttribute(Of ProgIdAttribute)().Value
                Dim clsid = "{" & type.GUID.ToString().ToUpperInvariant() & "}"
                Dim app = DirectCast(Activator.CreateInstance(type), Application)

                Dim server = "Hosts\" & app.VersionString & "\PCDLRN.exe"
                Dim folder = Path.GetDirectoryName(server)
                If folder <> "" Then Directory.CreateDirectory(folder)
                File.Copy(GetType(Install).Assembly.Location, server, True)
                Registry.ClassesRoot.CreateSubKey(progId & "\CLSID").SetValue("", clsid)
                Registry.LocalMachine.CreateSubKey("SOFTWARE\Classes\CLSID\" & clsid & "\LocalServer32").SetValue("", server)

                Dim language = String.Join(Path.DirectorySeparatorChar, {"C:", "ProgramData", app.LanguageFolder, "language.dat"})
                Directory.CreateDirectory(Path.GetDirectoryName(language))
                File.WriteAllText(language, "EN" & Environment.NewLine)

                With Registry.LocalMachine.CreateSubKey(SettingsKey & app.VersionString & "\Option")
                    .SetValue("LoadProbeUserSearchDirectory", probeFolder)
                    .SetValue("SearchOrder", "1")
                End With
                Console.WriteLine("Registered " & progId & " (" & app.VersionString & ")")
            Next
        End Sub
    End Module
End Namespace

Namespace PcdmisSettings

    ''' <summary>Reads the settings of one host version, as Install stores them.</summary>
    Public Class SettingsHandler
        Private ReadOnly Version As String

        Public Sub New(version As String)
            Me.Version = version
        End Sub

        ''' <summary>False when the setting does not exist. The level is not used by the stand-in.</summary>
        Public Function GetValue(level As Integer, section As String, name As String, ByRef value As String) As Boolean
            Using key = Registry.LocalMachine.OpenSubKey(PCDLRN.Install.SettingsKey & Version & "\" & section)
                Dim stored = key?.GetValue(name)
                If stored Is Nothing Then Return False
                value = CStr(stored)
                Return True
            End Using
        End Function
    End Class
End Namespace

Namespace Shell

    ''' <summary>
    ''' The system shell: opens a file with the desktop's opener, xdg-open (Mono's own shell
    ''' execute does not reach it).
    ''' </summary>
    <ProgId("Shell.Application")>
    Public Class Application
        Public Sub ShellExecute(file As String, arguments As String, folder As String, verb As String, show As Integer)
            Process.Start(New ProcessStartInfo("xdg-open", """" & file & """") With {.UseShellExecute = False, .WorkingDirectory = folder})
        End Sub
    End Class
End Namespace
