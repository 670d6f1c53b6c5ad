' Each test drives the launcher as a user would. The game stand-in from stubs/ is built beside the
' tests, and the tests run in its folder, where Mono finds the game's bare file name.
Public Class LauncherTests
    Implements IDisposable

    Private ReadOnly folder As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
    Private ReadOnly log As String = Path.Combine(folder, "ioUrbanTerror.log")
    ' The game's path in Windows form, as it is typed into the file dialog under Mono.
    Private ReadOnly gamePath As String = Path.Combine(folder, "ioUrbanTerror.exe").Replace("/", "\")
    Private ReadOnly userGame As String = GetSetting("Ressources", "Game", "Path", "")
    Private ReadOnly windows As New List(Of Form)
    Private ReadOnly shown As New HashSet(Of Form)
    Private ReadOnly timer As New Timer With {.Interval = 200}

    Public Sub New()
        Environment.CurrentDirectory = folder
        File.Delete(log)
        SaveSetting("Ressources", "Game", "Path", gamePath)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
        SaveSetting("Ressources", "Game", "Path", userGame)
    End Sub

    ' Answers the windows that the launcher opens, in turn: each answer is the button to click, after
    ' "text|" when the text is first typed into the window's box. A window with no answer is closed.
    Private Sub Answer(ParamArray answers As String())
        Dim pending As New Queue(Of String)(answers)
        AddHandler timer.Tick,
            Sub()
                Dim window As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal And Not shown.Contains(f))
                If window Is Nothing Then Return
                windows.Add(window)
                ' The file dialog's window comes back when the dialog is shown again.
                shown.Add(window)
                AddHandler window.VisibleChanged, Sub() shown.Remove(window)
                Dim steps As String() = If(pending.Count > 0, pending.Dequeue(), "").Split("|"c)
                If steps.Length = 2 Then
                    window.Controls.OfType(Of ComboBox).First(Function(box) box.DropDownStyle = ComboBoxStyle.DropDown).Text = steps(0)
                End If
                Dim button As Button = window.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = steps.Last())
                ' Clicked after the tick, since the timer does not tick again before the tick returns.
                window.BeginInvoke(New MethodInvoker(Sub() If button Is Nothing Then window.Close() Else button.PerformClick()))
            End Sub
        timer.Start()
    End Sub

    ' Mono's message box keeps its text in this field.
    Private Shared Function MessageText(window As Form) As String
        Return window.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(window)
    End Function

    Private Shared Function Open() As UrtLauncher.Form1
        Dim form As New UrtLauncher.Form1()
        form.Show()
        Return form
    End Function

    Private Shared Sub Click(form As Form, button As String)
        CType(form.Controls(button), Button).PerformClick()
    End Sub

    ' The line that the game stand-in wrote: the folder it ran in, then the arguments it got.
    Private Function Recorded() As String
        Dim deadline As Date = Now.AddSeconds(20)
        While Not (File.Exists(log) AndAlso File.ReadAllText(log).EndsWith(vbLf)) And Now < deadline
            Threading.Thread.Sleep(100)
        End While
        Return File.ReadAllText(log).TrimEnd()
    End Function

    Private Function Launch(typed As String) As String
        Dim form As UrtLauncher.Form1 = Open()
        If typed IsNot Nothing Then form.Controls("textbox").Text = typed
        Click(form, "LaunchGame")
        Assert.True(form.IsDisposed)
        Return Recorded()
    End Function

    <Fact>
    Public Sub OpensNamedAfterTheSavedGameAndCancelCloses()
        Dim form As UrtLauncher.Form1 = Open()
        Assert.NotNull(form.Icon)
        Assert.Equal("Launch ioUrbanTerror", form.Controls("LaunchGame").Text)
        Click(form, "Cancel")
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub FirstStartAsksForTheGameAndSavesTheChoice()
        SaveSetting("Ressources", "Game", "Path", "")
        Answer("OK", "Cancel", gamePath + "|Open", "No")
        Dim form As UrtLauncher.Form1 = Open()
        Assert.Equal("Urban Terror not found", windows(0).Text)
        Assert.False(form.Controls("LaunchGame").Enabled)
        Assert.Equal("Choose your valid Urban Terror game exe.", form.Controls("Label1").Text)
        Click(form, "ChoseNewGame")
        Assert.Equal(gamePath, GetSetting("Ressources", "Game", "Path", ""))
        Assert.True(form.Controls("LaunchGame").Enabled)
        Assert.Equal("Launch ioUrbanTerror", form.Controls("LaunchGame").Text)
        Assert.Equal("Enter Ip:port to connect to a server:", form.Controls("Label1").Text)
    End Sub

    <Fact>
    Public Sub NewGameLaunchedNowStartsItWithNoServer()
        Dim form As UrtLauncher.Form1 = Open()
        Answer(gamePath + "|Open", "Yes")
        Click(form, "ChoseNewGame")
        Application.DoEvents()
        Assert.True(form.IsDisposed)
        Assert.Equal(folder + " +exec autoexec", Recorded())
    End Sub

    <Fact>
    Public Sub LaunchConnectsToTheTypedServer()
        Assert.Equal(folder + " +exec autoexec +connect localhost:27961 +rconpassword def +password abc",
                     Launch("localhost:27961;password=abc;rconpassword=def"))
    End Sub

    <Theory>
    <InlineData("localhost:0;junk;rconpassword=def", " +connect localhost:27960 +rconpassword def")>
    <InlineData("localhost;password=a""b", " +connect localhost:27960")>
    Public Sub TypedServerRules(typed As String, expected As String)
        Assert.Equal(folder + " +exec autoexec" + expected, Launch(typed))
    End Sub

    <Fact>
    Public Sub LaunchWithThePlaceholderStartsWithNoServer()
        Assert.Equal(folder + " +exec autoexec", Launch(Nothing))
    End Sub

    <Theory>
    <InlineData("urt://localhost:27961/?password=abc&rconpassword=def", " +connect localhost:27961 +rconpassword def +password abc")>
    <InlineData("urt://localhost:0/?junk&password=a%20b&rconpassword=def", " +connect localhost:27960 +rconpassword def")>
    Public Sub UrtLinkConnectsAndCloses(link As String, expected As String)
        Dim launcher As Process = Process.Start(New ProcessStartInfo("mono", "UrtLauncher.exe " + link) With {.UseShellExecute = False})
        Assert.True(launcher.WaitForExit(30000))
        Assert.Equal(folder + " +exec autoexec" + expected, Recorded())
    End Sub

    <Fact>
    Public Sub GameThatCannotStartKeepsTheLauncherOpen()
        SaveSetting("Ressources", "Game", "Path", folder.Replace("/", "\") + "\missing.exe")
        Answer("OK")
        Dim form As UrtLauncher.Form1 = Open()
        Click(form, "LaunchGame")
        Assert.Equal("missing.exe can't be launched. Open UrTlauncher manually and try to select another game exe.", MessageText(windows.Single()))
        Assert.False(form.IsDisposed)
        form.Close()
    End Sub

    <Theory>
    <InlineData("local-host.example_1", True)>
    <InlineData("", False)>
    <InlineData("a b", False)>
    <InlineData("a""b", False)>
    Public Sub IsValidAcceptsOnlyHostCharacters(addr As String, valid As Boolean)
        Assert.Equal(valid, New UrtLauncher.Form1().IsValid(addr))
    End Sub
End Class
