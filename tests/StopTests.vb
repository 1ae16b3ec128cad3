''' <summary>
''' Checks that Stop! (Button5) ends only the current run: a timer clicks it 300 ms into three
''' one-second copies, which leaves one output file, and a second Run! then produces all three.
''' </summary>
Public Class StopTests

    <Fact>
    Public Sub StopSkipsTheRestOfTheRunOnly()
        Using work As New WorkFolder()
            Dim output As String = work.Folder("out")
            ' A codec that takes a second per file, so that Stop! is clicked while the first runs.
            Dim form = RunTests.Fill(work.Folder("wav", "a.wav", "b.wav", "c.wav"), output, "-c 'sleep 1; cp ""$0"" ""$1""' %infile %outfile", True, codec:="/bin/sh")
            Dim timer As New Timer() With {.Interval = 300}
            AddHandler timer.Tick, Sub()
                                       timer.Stop()
                                       form.Button5.PerformClick()
                                   End Sub
            timer.Start()
            ' The form timer fires during this click, so the run must keep processing window
            ' messages while it works.
            form.Button3.PerformClick()
            Assert.Single(Directory.GetFiles(output))
            form.Button3.PerformClick()
            Assert.Equal(3, Directory.GetFiles(output).Length)
            form.Close()
        End Using
    End Sub
End Class
