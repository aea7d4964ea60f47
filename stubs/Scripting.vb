' Stand-in for the Scripting Runtime's FileSystemObject and Drive, which Windows gives the program
' and this machine lacks, with only the members that Module1.GetDriveSerialNumber calls. Under
' Mono a drive is the file system that holds a path, found through Mono.Posix.
Imports Mono.Unix.Native

Namespace Global.Scripting

    Public Class FileSystemObject

        ' The drive that holds the path: the mount point of its file system.
        Public Function GetDriveName(ByVal path As String) As String
            Dim dir As String = System.IO.Path.GetFullPath(path)
            Dim st As Stat
            Syscall.stat(dir, st)
            Dim device As ULong = st.st_dev
            Do
                Dim up As String = System.IO.Path.GetDirectoryName(dir)
                If up Is Nothing OrElse Syscall.stat(up, st) <> 0 OrElse st.st_dev <> device Then Exit Do
                dir = up
            Loop
            Return dir
        End Function

        Public Function GetDrive(ByVal name As String) As Drive
            Return New Drive(name)
        End Function

    End Class

    Public Class Drive
        Private ReadOnly root As String

        Friend Sub New(ByVal name As String)
            root = name
        End Sub

        Public ReadOnly Property IsReady As Boolean
            Get
                Dim buf As Statvfs
                Return Syscall.statvfs(root, buf) = 0
            End Get
        End Property

        ' The id the system gives the volume (statvfs's f_fsid), cut to 32 bits.
        Public ReadOnly Property SerialNumber As Integer
            Get
                Dim buf As Statvfs
                Syscall.statvfs(root, buf)
                Return BitConverter.ToInt32(BitConverter.GetBytes(buf.f_fsid), 0)
            End Get
        End Property

    End Class

End Namespace
