Imports System.Text.RegularExpressions

Public Class Form1
    ''' <summary>
    ''' The path is checked again after the dialog, because the user may cancel it and leave no path
    ''' stored.
    ''' </summary>
    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        If Not HaveUrtGame() Then
            MsgBox("The path to the Urban Terror executable is not valid." + vbLf + "You will have to select a new one.", MsgBoxStyle.Critical, "Urban Terror not found")
            ' Choosing a file raises ChoseUrtClient_FileOk, which saves the path before this
            ' dialog returns.
            ChoseUrtClient.ShowDialog()
        End If

        ' If UrT game found & last args
        If (HaveUrtGame() And Command.Contains("urt://")) Then
            ParseCmd()
        End If

        IHM_Refresh()
    End Sub

    Private Sub ParseCmd()
        ' Command() returns the whole argument string passed to the program, not split into words.
        Dim args As String = Command()

        If args.StartsWith("urt://") Then
            'Init
            Dim ip As String
            Dim str_port As String
            Dim urtPassword As String = ""
            Dim rconPassword As String = ""

            ' Remove URT protocol
            args = args.Substring(6)

            If args.Contains("/") Then
                ' Only the text before the first slash is kept as the host, and only the segment
                ' after it is read as a query, so any later segments are ignored.
                Dim param As String() = args.Split("/")
                args = param(0)
                If param(1).Contains("?") Then
                    param(1) = param(1).Replace("?", "")
                End If
                Dim data As String() = param(1).Split("&")

                For Each item As String In data
                    ' Both sides of And are always evaluated, so an item with no "=" throws
                    ' IndexOutOfRange here even when it has neither prefix; the Catch just skips
                    ' that item.
                    Try

                        ' Parsing connect args
                        If item.StartsWith("rconpassword=") And IsValid(item.Split("=")(1)) Then
                            ' rconpassword parsed
                            rconPassword = " +rconpassword """ + item.Split("=")(1) + """ "
                        ElseIf item.StartsWith("password=") And IsValid(item.Split("=")(1)) Then
                            ' password parsed
                            urtPassword = " +password """ + item.Split("=")(1) + """ "
                        End If
                    Catch ex As Exception
                        ' Error, maibe protocol error
                    End Try
                Next
            End If

            ' Parse ip:port
            If args.Contains(":") Then
                ip = args.Substring(0, args.LastIndexOf(":"))
                str_port = Val(args.Substring(args.LastIndexOf(":") + 1)) ' Get int
            Else
                ip = args
                str_port = 27960
            End If

            ' If parsed port integer = 0 (invalid), then default port
            If str_port = 0 Then
                str_port = 27960
            End If

            If IsValid(ip) Then
                If StartGame("+connect " + ip + ":" + str_port + rconPassword + urtPassword) Then
                    ' Close application
                    Me.Close()
                End If
            Else
                MsgBox("Arguments error (ip or host invalide)")
            End If
        Else
            MsgBox("Arguments error (protocol need to be urt:// )")
        End If
    End Sub

    ' Check if ip or host is valid
    Public Function IsValid(ByVal addr As String) As Boolean
        ' The pattern accepts one or more letters, digits, ".", "_" or "-", so hostnames and IPv4
        ' addresses pass but anything with a colon or space does not.
        Dim rgxIP As New Regex("^([0-9a-zA-Z\._-]+)$")
        Dim bIP As Boolean = False
        If addr = "" Then
            bIP = False
        Else
            bIP = rgxIP.IsMatch(addr)
        End If
        Return bIP
    End Function

    Private Sub IHM_Refresh()
        ' Update on application created
        If HaveUrtGame() Then
            Dim game As String = GetUrtGame()
            game = game.Substring(game.LastIndexOf("\") + 1)
            game = game.Remove(game.LastIndexOf("."))
            LaunchGame.Text = "Launch " + game
            LaunchGame.Enabled = True
            Label1.Text = "Enter Ip:port to connect to a server:"
        Else
            LaunchGame.Enabled = False
            LaunchGame.Text = "Launch Urban Terror"
            Label1.Text = "Choose your valid Urban Terror game exe."
        End If
    End Sub


    Private Function HaveUrtGame() As Boolean
        ' GetSetting returns the "" default when nothing has been saved, so an empty string means
        ' no game has been chosen.
        Dim reg As String = GetSetting("Ressources", "Game", "Path", "")
        Return reg.Length > 0
    End Function

    Private Function GetUrtGame() As String
        Return GetSetting("Ressources", "Game", "Path", "")
    End Function

    Private Sub SetUrtGame(ByVal path As String)
        SaveSetting("Ressources", "Game", "Path", path)
    End Sub

    Private Sub Button_Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub Button_ChoseNewUrt_Click(sender As System.Object, e As System.EventArgs) Handles ChoseNewGame.Click
        ChoseUrtClient.ShowDialog()
        IHM_Refresh()
    End Sub

    Private Sub ChoseUrtClient_FileOk(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles ChoseUrtClient.FileOk
        SetUrtGame(ChoseUrtClient.FileName)
        If MsgBox("Do you want to launch game now ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If Not Command.Contains("urt://") Then
                StartGame()
            End If
            ' Close application once the dialog is gone: Mono ignores Close on the form it disables
            Me.BeginInvoke(New Action(AddressOf Me.Close))
        End If
    End Sub

    Private Sub LaunchGame_Click(sender As System.Object, e As System.EventArgs) Handles LaunchGame.Click
        Dim tostart As String = ""
        Dim ip As String
        Dim str_port As String
        Dim urtPassword As String = ""
        Dim rconPassword As String = ""

        'Get input IP
        Dim iptext As String = textbox.Text


        ' The text "IP:port…" is treated as an empty box, so the game is started without a connect
        ' argument.
        If iptext.Length > 1 And Not iptext = "IP:port…" Then

            'Get args
            Dim data As String() = iptext.Split(";")

            Dim serverIp As String = data(0)

            ' Parse ip:port
            If serverIp.Contains(":") Then
                ip = serverIp.Substring(0, serverIp.LastIndexOf(":"))
                str_port = Val(serverIp.Substring(serverIp.LastIndexOf(":") + 1)) ' Get int
            Else
                ip = serverIp
                str_port = 27960
            End If

            ' If parsed port integer = 0 (invalid), then default port
            If str_port = 0 Then
                str_port = 27960
            End If

            ' data(0) is included in the loop, but it only sets a password if it starts with one
            ' of the prefixes.
            For Each item As String In data
                Try

                    ' Parsing connect args
                    If item.StartsWith("rconpassword=") And IsValid(item.Split("=")(1)) Then
                        ' rconpassword parsed
                        rconPassword = " +rconpassword """ + item.Split("=")(1) + """ "
                    ElseIf item.StartsWith("password=") And IsValid(item.Split("=")(1)) Then
                        ' password parsed
                        urtPassword = " +password """ + item.Split("=")(1) + """ "
                    End If
                Catch ex As Exception
                    ' Error, maibe protocol error
                End Try
            Next

            tostart = "+connect " + ip + ":" + str_port + rconPassword + urtPassword
        Else
            ' An empty argument makes StartGame run only the autoexec, so the game starts on its
            ' menu.
            tostart = ""
        End If

        If StartGame(tostart) Then
            ' Close application
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The file name and working directory are split out of the saved full path. Any launch failure
    ''' is reported to the user and returns False, so callers keep the form open.
    ''' </summary>
    Private Function StartGame(Optional ByVal arg As Object = "") As Boolean
        Dim game As String = GetUrtGame()

        Try
            Dim myStart As New ProcessStartInfo()
            myStart.FileName = game.Substring(game.LastIndexOf("\") + 1)
            myStart.WorkingDirectory = game.Substring(0, game.LastIndexOf("\"))
            ' The caller's argument is appended after "+exec autoexec ", so the connect and
            ' password options come after the autoexec.
            myStart.Arguments = "+exec autoexec " + arg
            Process.Start(myStart)
        Catch ex As Exception
            ' This also covers a saved path with no "\": Substring(0, -1) above throws inside the
            ' Try.
            MsgBox(game.Substring(game.LastIndexOf("\") + 1) + " can't be launched. Open UrTlauncher manually and try to select another game exe.", MsgBoxStyle.Critical)
            Return False
        End Try

        Return True
    End Function
End Class
