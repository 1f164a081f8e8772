''' <summary>
''' Form1_Closing ends the process, so the save on close is tested on DUC2SAV.exe in a process of
''' its own, under the same display.
''' </summary>
Public Class RestartTests
    ''' <summary>
    ''' These Xlib calls send a window the same close request a window manager sends, addressed to
    ''' the window id found by xdotool.
    ''' </summary>
    <DllImport("libX11.so.6")>
    Private Shared Function XOpenDisplay(name As IntPtr) As IntPtr
    End Function

    <DllImport("libX11.so.6")>
    Private Shared Function XInternAtom(display As IntPtr, name As String, onlyIfExists As Boolean) As IntPtr
    End Function

    <DllImport("libX11.so.6")>
    Private Shared Function XSendEvent(display As IntPtr, window As IntPtr, propagate As Boolean, mask As IntPtr, ByRef message As ClientMessage) As Integer
    End Function

    <DllImport("libX11.so.6")>
    Private Shared Function XCloseDisplay(display As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Laid out as an Xlib client message padded to a fixed size; Data holds only the first data
    ''' word, where WM_DELETE_WINDOW is carried.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Size:=192)>
    Private Structure ClientMessage
        Public Type As Integer
        Public Serial As IntPtr
        Public SendEvent As Integer
        Public Display As IntPtr
        Public Window As IntPtr
        Public MessageType As IntPtr
        Public Format As Integer
        Public Data As IntPtr
    End Structure

    Private Shared Function Run(command As String, arguments As String) As String
        Using p = Process.Start(New ProcessStartInfo(command, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' All output is read before waiting, so a full pipe cannot stall the child process.
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>
    ''' Starts DUC2SAV.exe in its own process, clicks the named boxes, and closes its window as a
    ''' window manager does, which raises Form1_Closing.
    ''' </summary>
    Private Shared Sub StartClickAndClose(ParamArray boxes() As String)
        ' The other tests' forms, hidden, bear the same name.
        Dim others = Run("xdotool", "search --name ""^DUC to SAV$""").Split()
        ' Runs under mono from the test output folder, so the program reads and writes the
        ' duc2sav.ini placed there.
        Using program = Process.Start(New ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DUC2SAV.exe")) With {.UseShellExecute = False})
            Dim window As String = Nothing
            ' Polls up to 100 times, 200 ms apart, for a visible window of that title that was not
            ' there before.
            For tries = 1 To 100
                window = Run("xdotool", "search --onlyvisible --name ""^DUC to SAV$""").Split().Except(others).FirstOrDefault()
                If window IsNot Nothing Then Exit For
                Threading.Thread.Sleep(200)
            Next
            Threading.Thread.Sleep(1000)
            Dim tree = Run("xwininfo", "-tree -id " & window)
            For Each box In boxes
                ' Finds the box by its caption in the xwininfo tree, takes the two offsets after
                ' its size field, and clicks 5 pixels in from that corner.
                Dim at = System.Text.RegularExpressions.Regex.Match(tree, """" & box & """: \(\)\s+\S+\s+\+(-?\d+)\+(-?\d+)")
                Run("xdotool", $"mousemove {CInt(at.Groups(1).Value) + 5} {CInt(at.Groups(2).Value) + 5} click 1")
            Next
            Dim display = XOpenDisplay(IntPtr.Zero)
            ' WM_PROTOCOLS carrying WM_DELETE_WINDOW in 32-bit format is the standard close
            ' request, so the form's Closing handler runs.
            Dim message As New ClientMessage With {.Type = 33, .Display = display, .Window = New IntPtr(CLng(window)), .Format = 32,
                .MessageType = XInternAtom(display, "WM_PROTOCOLS", False), .Data = XInternAtom(display, "WM_DELETE_WINDOW", False)}
            XSendEvent(display, message.Window, False, IntPtr.Zero, message)
            XCloseDisplay(display)
            Assert.True(program.WaitForExit(30000))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsComeBackAfterARestart()
        Dim ini = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "duc2sav.ini")
        ' A section the program does not own; the save must keep it and add [Setting] after it.
        File.WriteAllText(ini, "[Other]" & vbCrLf & "hand=edited" & vbCrLf)
        StartClickAndClose("常に手前に表示する", "結合用バッチファイルを出力する")
        Dim saved = "[Other]" & vbCrLf & "hand=edited" & vbCrLf & "[Setting]" & vbCrLf & "TopMostMode=1" & vbCrLf & "OverWriteCheckMode=0" & vbCrLf & "MakeBatMode=1" & vbCrLf
        Assert.Equal(saved, File.ReadAllText(ini))
        ' The next start ticks the boxes from the file, and closing saves what they show.
        File.WriteAllText(ini, saved.Replace("TopMostMode=1", "TopMostMode=0").Replace("OverWriteCheckMode=0", "OverWriteCheckMode=1"))
        StartClickAndClose("常に手前に表示する")
        Assert.Equal(saved.Replace("OverWriteCheckMode=0", "OverWriteCheckMode=1"), File.ReadAllText(ini))
        File.Delete(ini)
    End Sub
End Class
