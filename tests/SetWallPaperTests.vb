''' <summary>
''' Starts the built SetWallPaper.exe as a user does, on the X display of the run (a 1920x1080
''' screen), with a HOME of its own, and reads the wallpaper.bmp and the wallpaper setting it leaves.
''' </summary>
Public Class SetWallPaperTests
    Private ReadOnly sAppPath As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly sWallPaperFile As String = Path.Combine(sAppPath, "wallpaper.bmp")
    Private ReadOnly sHome As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(sHome)
        File.Delete(sWallPaperFile)
    End Sub

    Private Function Start(ByVal sArguments As String) As Process
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(sAppPath, "SetWallPaper.exe") & """ " & sArguments)
        info.UseShellExecute = False
        info.WorkingDirectory = sHome
        info.EnvironmentVariables("HOME") = sHome
        Return Process.Start(info)
    End Function

    Private Sub AssertSetAsWallPaper(ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal nFitMode As Integer, ByVal nWallPaperWidth As Integer, ByVal nWallPaperHeight As Integer)
        Using b As New Bitmap(nWidth, nHeight)
            b.Save(Path.Combine(sHome, "picture.png"), ImageFormat.Png)
        End Using
        Using p As Process = Start("picture.png " & nFitMode)
            Assert.True(p.WaitForExit(60000))
        End Using
        Using wallPaper As Image = Image.FromFile(sWallPaperFile)
            Assert.Equal(New Size(nWallPaperWidth, nWallPaperHeight), wallPaper.Size)
        End Using
        Assert.Equal(sWallPaperFile & vbLf, File.ReadAllText(Path.Combine(sHome, ".wallpaper")))
    End Sub

    <Fact>
    Public Sub Mode0SavesThePictureAsItIs()
        AssertSetAsWallPaper(3000, 2000, 0, 3000, 2000)
    End Sub

    <Theory>
    <InlineData(4000, 1000, 1920, 480)>
    <InlineData(1000, 2000, 540, 1080)>
    <InlineData(3000, 2000, 1620, 1080)>
    <InlineData(800, 600, 800, 600)>
    Public Sub Mode1ShrinksThePictureToFitTheScreenKeepingItsRatio(ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal nWallPaperWidth As Integer, ByVal nWallPaperHeight As Integer)
        AssertSetAsWallPaper(nWidth, nHeight, 1, nWallPaperWidth, nWallPaperHeight)
    End Sub

    ''' <summary>No arguments, a file that doesn't exist, a file that isn't a picture, a mode that isn't a
    ''' number, then one that isn't 0 or 1: each shows its error box and writes nothing.</summary>
    <Theory>
    <InlineData("")>
    <InlineData("missing.png 1")>
    <InlineData("corrupt.png 1")>
    <InlineData("picture.png x")>
    <InlineData("picture.png 2")>
    Public Sub ErrorBoxOpensAndNothingIsWritten(ByVal sArguments As String)
        File.WriteAllText(Path.Combine(sHome, "corrupt.png"), "not a picture")
        Using b As New Bitmap(8, 8)
            b.Save(Path.Combine(sHome, "picture.png"), ImageFormat.Png)
        End Using
        Using p As Process = Start(sArguments)
            Using xdotool As Process = Process.Start("xdotool", "search --sync --name ^ERROR$ windowfocus key Return")
                Assert.True(xdotool.WaitForExit(60000))
                Assert.Equal(0, xdotool.ExitCode)
            End Using
            Assert.True(p.WaitForExit(60000))
        End Using
        Assert.False(File.Exists(sWallPaperFile))
        Assert.False(File.Exists(Path.Combine(sHome, ".wallpaper")))
    End Sub
End Class
