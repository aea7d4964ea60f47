Imports Microsoft.Win32

Public Class Module1Tests

    <Fact>
    Public Sub WriteToRegistryWritesAValueThatReadsBack()
        Assert.True(WriteToRegistry(RegistryHive.CurrentUser, "Software\vfp2vb_tests", "answer", "42"))
        Assert.Equal("42", Registry.CurrentUser.OpenSubKey("Software\vfp2vb_tests").GetValue("answer"))
        Assert.False(WriteToRegistry(CType(99, RegistryHive), "Software\vfp2vb_tests", "answer", "42"))
    End Sub

    <Fact>
    Public Sub GetDriveSerialNumberIsTheVolumeId()
        ' Every mounted drive, the current one first, so that ids with their high bit set are met.
        For Each drive As String In {"."}.Concat(IO.File.ReadAllLines("/proc/mounts").Select(Function(m) m.Split(" "c)(1)))
            Dim stat As Process = Process.Start(New ProcessStartInfo("stat", "-f -c %i " & drive) With {.RedirectStandardOutput = True, .UseShellExecute = False})
            ' stat prints the two 32-bit words of statvfs's f_fsid low word first, so the serial, the
            ' low word, is its first eight hex digits.
            Dim fsid As String = stat.StandardOutput.ReadToEnd().Trim()
            If fsid = "" Then Continue For
            fsid = fsid.PadLeft(16, "0"c)
            Assert.Equal(System.Convert.ToInt64(fsid.Substring(0, 8), 16), GetDriveSerialNumber(If(drive = ".", "", drive)))
        Next
        Assert.Equal(-1, GetDriveSerialNumber("/no/such/drive"))
    End Sub

End Class
