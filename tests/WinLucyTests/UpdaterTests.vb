Imports System.IO.Compression

Public Class UpdaterTests
    <Fact>
    Public Sub S5_UpdaterUnpacksTheZipOverTheInstallFolder()
        ' update.exe runs from <install>\Selvavio\WlUpdate, where WinLucy's updater puts it
        Dim install = Path.Combine(Path.GetTempPath(), "install-" & Path.GetRandomFileName())
        ' The updater sits two folders below the install root, so the asserts show it writes to
        ' that root and not to its own folder.
        Dim cartellaUpdate = Path.Combine(install, "Selvavio", "WlUpdate")
        Directory.CreateDirectory(cartellaUpdate)
        For Each nome In {"update.exe", "update.exe.config", "libwinlucynative.so"}
            ' These files come from the test's output folder and must have been built there, or
            ' File.Copy throws.
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, nome), Path.Combine(cartellaUpdate, nome))
        Next
        ' An older leggimi.txt at the root shows that the update overwrites existing files.
        File.WriteAllText(Path.Combine(install, "leggimi.txt"), "versione vecchia")
        Dim contenuto = Path.Combine(Path.GetTempPath(), "zip-" & Path.GetRandomFileName())
        ' A subfolder checks that nested zip entries are recreated under the root.
        Directory.CreateDirectory(Path.Combine(contenuto, "Suoni"))
        File.WriteAllText(Path.Combine(contenuto, "leggimi.txt"), "versione nuova")
        File.WriteAllText(Path.Combine(contenuto, "Suoni", "avvio.wav"), "RIFF")
        Dim zip = Path.Combine(cartellaUpdate, "portable.zip")
        ZipFile.CreateFromDirectory(contenuto, zip)

        ' The zip path is quoted as update.exe's single argument, so temp paths with spaces stay
        ' whole.
        Using p = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(cartellaUpdate, "update.exe") & """ """ & zip & """") With {.UseShellExecute = False})
            ' This fails only if the updater runs past 60 seconds; its exit code goes unchecked.
            Assert.True(p.WaitForExit(60000))
        End Using

        Assert.Equal("versione nuova", File.ReadAllText(Path.Combine(install, "leggimi.txt")))
        Assert.True(File.Exists(Path.Combine(install, "Suoni", "avvio.wav")))
    End Sub
End Class
