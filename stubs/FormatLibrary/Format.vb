' Stand-in for FormatLibrary.Format, an outside Windows tool that formats a drive with the
' switches of the Windows "format" command. This plain stand-in does not make a file system: it
' empties the root of the chosen drive (every file and folder on it) and reports through the same
' events as the tool. The switches are reported, not applied.

Namespace FormatLibrary

    ''' <summary>
    ''' Empties a drive and reports the progress through events.
    ''' </summary>
    Public Class Format

        ''' <summary>
        ''' a line of progress
        ''' </summary>
        Public Event MsgOutput(ByVal message As String)
        ''' <summary>
        ''' a line describing an error
        ''' </summary>
        Public Event MsgErrorOutput(ByVal message As String)
        ''' <summary>
        ''' the drive is done; driveLetter as passed to formatDrive
        ''' </summary>
        Public Event ProcessCompleted(ByVal driveLetter As String)

        ''' <summary>
        ''' Empties the drive driveLetter ("G:", or the mount folder of the drive) and raises
        ''' ProcessCompleted, also after errors (reported with MsgErrorOutput). The events are raised
        ''' on the calling thread before formatDrive returns.
        ''' </summary>
        ''' <param name="driveLetter">the drive</param>
        ''' <param name="arguments">switches of the Windows format command (file system, label ...)</param>
        ''' <param name="owner">the window that started the formatting</param>
        Public Sub formatDrive(ByVal driveLetter As String, ByVal arguments As String, ByVal owner As Object)
            Dim root As System.IO.DirectoryInfo = Nothing
            For Each drive As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives()
                If drive.Name.TrimEnd("\"c, "/"c).Equals(driveLetter.TrimEnd("\"c, "/"c), StringComparison.OrdinalIgnoreCase) Then
                    root = drive.RootDirectory
                    Exit For
                End If
            Next
            ' Mono lists only some mounted drives; a drive may also be given by its mount folder.
            If root Is Nothing AndAlso System.IO.Directory.Exists(driveLetter) Then
                root = New System.IO.DirectoryInfo(driveLetter)
            End If

            If root Is Nothing Then
                RaiseEvent MsgErrorOutput(String.Format("drive {0} not found", driveLetter))
            ElseIf isSystemDrive(root) Then
                ' like the Windows tool, which does not format the drive the system runs from
                RaiseEvent MsgErrorOutput(String.Format("drive {0} holds the running system and cannot be formatted", driveLetter))
            Else
                RaiseEvent MsgOutput(String.Format("formatting drive {0} ({1}), switches: {2}", driveLetter, root.FullName, arguments))
                For Each entry As System.IO.FileSystemInfo In root.GetFileSystemInfos()
                    Try
                        entry.Attributes = System.IO.FileAttributes.Normal Or (entry.Attributes And System.IO.FileAttributes.Directory)
                        If TypeOf entry Is System.IO.DirectoryInfo Then
                            CType(entry, System.IO.DirectoryInfo).Delete(True)
                        Else
                            entry.Delete()
                        End If
                        RaiseEvent MsgOutput(String.Format("deleted {0}", entry.FullName))
                    Catch ex As Exception
                        RaiseEvent MsgErrorOutput(String.Format("{0}: {1}", entry.FullName, ex.Message))
                    End Try
                Next
                RaiseEvent MsgOutput(String.Format("drive {0} is empty", driveLetter))
            End If
            RaiseEvent ProcessCompleted(driveLetter)
        End Sub

        Private Shared Function isSystemDrive(ByVal root As System.IO.DirectoryInfo) As Boolean
            Dim rootPath As String = root.FullName.TrimEnd("\"c, "/"c)
            Dim programRoot As String = System.IO.Path.GetPathRoot(AppDomain.CurrentDomain.BaseDirectory).TrimEnd("\"c, "/"c)
            Return rootPath.Length = 0 OrElse rootPath.Equals(programRoot, StringComparison.OrdinalIgnoreCase)
        End Function

    End Class

End Namespace
