' Stand-in for the maker's helper program MnkServices.exe, which cannot be had here. The agent
' starts it from its own folder (MnkServices.exe sits beside Belleno.exe) for live updates:
'
'   mono MnkServices.exe get_update <file>
'   mono MnkServices.exe starting_update <file>
'
' <file> is a bare file name (Office_2.2.zip), as the update server's CheckUpdate returns it. The
' agent folder is the folder of MnkServices.exe; UAB below it holds the downloaded updates.
'
' get_update downloads the file into UAB\<file>. The address is the update server's: the
' application setting Belleno_wsUpdater_Updater in Belleno.exe.config beside this program, of
' which only scheme://host:port is kept; the file is fetched with HTTP GET from
' /updates/<file> there (the stand-in server in stubs/WebServices serves it). The download goes
' to UAB\<file>.part first, so a failed download leaves no UAB\<file> (the agent reads that file
' as "downloaded, not yet installed").
'
' starting_update waits (up to AGENT_EXIT_SECONDS) until no process runs Belleno.exe from this
' folder any more (the agent closes right after starting it), extracts the entries of the zip
' UAB\<file> into the agent folder, overwriting, moves UAB\<file> into UAB\OLD_UPDATE and writes
' there the marker the agent checks before offering an update again: the file name with its last
' three characters replaced by "txt" (Office_2.2.zip: UAB\OLD_UPDATE\Office_2.2.txt). Then it
' starts the agent again (mono <folder>/Belleno.exe, with this program's environment).
'
' Exit codes (the agent reads those of get_update: 0 and 3 offer to install, anything else is
' ignored):
'   0  get_update: downloaded; starting_update: installed and the agent started again
'   1  wrong command or file name
'   3  get_update: UAB\<file> is already there, nothing was downloaded (the agent shows its message
'      without "An update has been downloaded")
'   4  get_update: no update server address (Belleno.exe.config or the setting missing or wrong)
'   5  get_update: the download failed (the server answered an error, 404 when it has no such file)
'   6  starting_update: the agent was still running after AGENT_EXIT_SECONDS; nothing installed
'   7  starting_update: the update could not be installed, or the agent not started again
' Errors are written to stderr, progress to stdout.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports System.Xml

Module MnkServices

    Private Const EXIT_OK As Integer = 0
    Private Const EXIT_USAGE As Integer = 1
    Private Const EXIT_ALREADY_DOWNLOADED As Integer = 3
    Private Const EXIT_NO_ADDRESS As Integer = 4
    Private Const EXIT_DOWNLOAD_FAILED As Integer = 5
    Private Const EXIT_AGENT_RUNNING As Integer = 6
    Private Const EXIT_INSTALL_FAILED As Integer = 7

    Private Const AGENT_EXE As String = "Belleno.exe"
    Private Const AGENT_EXIT_SECONDS As Integer = 60
    Private Const UPDATER_SETTING As String = "Belleno_wsUpdater_Updater"

    Private m_folder As String

    Function Main(ByVal args() As String) As Integer
        m_folder = Path.GetDirectoryName(Path.GetFullPath(Assembly.GetExecutingAssembly().Location))

        If args.Length <> 2 OrElse Not IsUpdateFileName(args(1)) Then
            Return Failure(EXIT_USAGE, "usage: mono MnkServices.exe get_update|starting_update <file>")
        End If
        Select Case args(0)
            Case "get_update"
                Return GetUpdate(args(1))
            Case "starting_update"
                Return StartingUpdate(args(1))
            Case Else
                Return Failure(EXIT_USAGE, "unknown command: " & args(0))
        End Select
    End Function

    Private Function GetUpdate(ByVal fileName As String) As Integer
        Dim uab As String = Path.Combine(m_folder, "UAB")
        Dim target As String = Path.Combine(uab, fileName)
        If File.Exists(target) Then
            Console.WriteLine("MnkServices: " & target & " already downloaded")
            Return EXIT_ALREADY_DOWNLOADED
        End If

        Dim url As String
        Try
            url = UpdateUrl(fileName)
        Catch ex As Exception
            Return Failure(EXIT_NO_ADDRESS, "no update server address: " & ex.Message)
        End Try

        Dim part As String = target & ".part"
        Try
            Directory.CreateDirectory(uab)
            Console.WriteLine("MnkServices: downloading " & url)
            Using client As New WebClient()
                client.DownloadFile(url, part)
            End Using
            File.Move(part, target)
        Catch ex As Exception
            Try
                If File.Exists(part) Then File.Delete(part)
            Catch
            End Try
            Return Failure(EXIT_DOWNLOAD_FAILED, "download of " & url & " failed: " & ex.Message)
        End Try
        Console.WriteLine("MnkServices: downloaded " & target)
        Return EXIT_OK
    End Function

    ''' <summary>
    ''' scheme://host:port of the update server's address in Belleno.exe.config, followed by
    ''' /updates/ and the URL-encoded file name. Throws when there is no usable address.
    ''' </summary>
    Private Function UpdateUrl(ByVal fileName As String) As String
        Dim doc As New XmlDocument()
        doc.Load(Path.Combine(m_folder, AGENT_EXE & ".config"))
        Dim value As XmlNode = doc.SelectSingleNode("/configuration/applicationSettings/Belleno.My.MySettings/setting[@name='" & UPDATER_SETTING & "']/value")
        If value Is Nothing Then Throw New InvalidDataException("setting " & UPDATER_SETTING & " not found")
        Dim address As New Uri(value.InnerText.Trim(), UriKind.Absolute)
        Return address.GetLeftPart(UriPartial.Authority) & "/updates/" & Uri.EscapeDataString(fileName)
    End Function

    Private Function StartingUpdate(ByVal fileName As String) As Integer
        Dim agent As String = Path.Combine(m_folder, AGENT_EXE)
        Dim uab As String = Path.Combine(m_folder, "UAB")
        Dim source As String = Path.Combine(uab, fileName)

        Dim limit As DateTime = DateTime.Now.AddSeconds(AGENT_EXIT_SECONDS)
        While AgentRunning(agent)
            If DateTime.Now > limit Then
                Return Failure(EXIT_AGENT_RUNNING, AGENT_EXE & " still running after " & AGENT_EXIT_SECONDS & " s, update not installed")
            End If
            Thread.Sleep(500)
        End While

        Try
            If Not File.Exists(source) Then Throw New FileNotFoundException("update file not found", source)
            Console.WriteLine("MnkServices: installing " & source)
            Extract(source)

            Dim oldFolder As String = Path.Combine(uab, "OLD_UPDATE")
            Directory.CreateDirectory(oldFolder)
            Dim moved As String = Path.Combine(oldFolder, fileName)
            If File.Exists(moved) Then File.Delete(moved)
            File.Move(source, moved)
            File.WriteAllText(Path.Combine(oldFolder, fileName.Substring(0, fileName.Length - 3) & "txt"), _
                              fileName & " installed " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & Environment.NewLine)

            Console.WriteLine("MnkServices: starting " & agent)
            Dim info As New ProcessStartInfo("mono", """" & agent & """")
            info.UseShellExecute = False
            Process.Start(info).Dispose()
        Catch ex As Exception
            Return Failure(EXIT_INSTALL_FAILED, "update " & fileName & " not installed: " & ex.ToString())
        End Try
        Return EXIT_OK
    End Function

    ''' <summary>
    ''' Whether another process runs this folder's Belleno.exe. On Linux, Mono maps the assembly it
    ''' runs, so the path shows in /proc/[pid]/maps; elsewhere any process named Belleno counts.
    ''' </summary>
    Private Function AgentRunning(ByVal agent As String) As Boolean
        If Not Directory.Exists("/proc") Then Return Process.GetProcessesByName("Belleno").Length > 0

        Dim self As Integer = Process.GetCurrentProcess().Id
        For Each dir As String In Directory.GetDirectories("/proc")
            Dim pid As Integer
            If Not Integer.TryParse(Path.GetFileName(dir), pid) OrElse pid = self Then Continue For
            Try
                For Each line As String In File.ReadAllLines(Path.Combine(dir, "maps"))
                    If line.EndsWith(" (deleted)") Then line = line.Substring(0, line.Length - 10)
                    If line.EndsWith(" " & agent, StringComparison.OrdinalIgnoreCase) Then Return True
                Next
            Catch ex As Exception
                ' The process has ended, or its maps cannot be read.
            End Try
        Next
        Return False
    End Function

    ''' <summary>
    ''' Extracts every entry of the zip into the agent folder, overwriting. Each file is written
    ''' beside its destination and then put in its place, so a running file (this program) is
    ''' replaced, not overwritten. A zip with an entry that would land outside the folder is
    ''' refused before anything is written.
    ''' </summary>
    Private Sub Extract(ByVal zipPath As String)
        Dim root As String = m_folder.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Using zip As ZipArchive = ZipFile.OpenRead(zipPath)
            Dim destinations As New List(Of String)
            For Each entry As ZipArchiveEntry In zip.Entries
                Dim name As String = entry.FullName.Replace("\"c, "/"c).Replace("/"c, Path.DirectorySeparatorChar)
                Dim dest As String = Path.GetFullPath(Path.Combine(m_folder, name))
                If Not dest.StartsWith(root, StringComparison.Ordinal) Then
                    Throw New InvalidDataException("zip entry outside the folder: " & entry.FullName)
                End If
                destinations.Add(dest)
            Next

            For i As Integer = 0 To zip.Entries.Count - 1
                Dim dest As String = destinations(i)
                If dest.EndsWith(Path.DirectorySeparatorChar) Then
                    Directory.CreateDirectory(dest)
                    Continue For
                End If
                Directory.CreateDirectory(Path.GetDirectoryName(dest))
                Dim temp As String = dest & ".new"
                zip.Entries(i).ExtractToFile(temp, True)
                If File.Exists(dest) Then File.Delete(dest)
                File.Move(temp, dest)
                Console.WriteLine("MnkServices:   " & zip.Entries(i).FullName)
            Next
        End Using
    End Sub

    ''' <summary>A bare file name, as the agent's IsUpdateFileName accepts, with room for the marker.</summary>
    Private Function IsUpdateFileName(ByVal name As String) As Boolean
        If name.Length <= 3 OrElse name = "." OrElse name = ".." Then Return False
        If name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse name.IndexOfAny(New Char() {"/"c, "\"c}) >= 0 Then Return False
        For Each c As Char In name
            If Char.IsWhiteSpace(c) Then Return False
        Next
        Return True
    End Function

    Private Function Failure(ByVal code As Integer, ByVal message As String) As Integer
        Console.Error.WriteLine("MnkServices: " & message)
        Return code
    End Function

End Module
