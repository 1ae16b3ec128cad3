''' <summary>
''' Follows the folder-by-folder chain that Button7 starts: one step converts a single origin
''' subfolder into the next numbered output subfolder, names it in the first line of C:\dir.txt,
''' updates the %10%/%11% tail of ult.param.txt and asks for a restart. A new Form1 then plays the
''' program starting again and takes the next step. StartChain makes the first step, and the tests
''' check a second step, the end of the list, and an empty dir.txt.
''' </summary>
Public Class FolderStepTests

    ''' <summary>An origin folder with two subfolders of one .wav each, and out\1 and out\2.</summary>
    Private Shared Function StartChain(ByVal work As WorkFolder) As String
        work.Folder("wav/x", "a.wav")
        work.Folder("wav/y", "b.wav")
        work.Folder("out/1")
        work.Folder("out/2")
        Dim form = RunTests.Fill(Path.Combine(work.Root, "wav"), Path.Combine(work.Root, "out"), "-f %infile -o %outfile", True)
        form.Button7.PerformClick()
        form.Close()
        ' shutdown.exe runs apart from the program, so this waits until the log holds one request.
        Assert.Equal({"shutdown.exe /r"}, work.ShutdownRequests(1))
        ' The first line of dir.txt is the origin subfolder this step converted, x or y in either
        ' order.
        Return File.ReadAllLines(work.C("dir.txt"))(0)
    End Function

    <Fact>
    Public Sub FolderStepRunsTheFirstFolderAndAsksForARestart()
        Using work As New WorkFolder()
            Dim first As String = StartChain(work)
            ' Subfolder order is not fixed, so the expected .flac name comes from whichever folder
            ' went first.
            Dim wav As String = Path.GetFileNameWithoutExtension(Directory.GetFiles(first)(0))
            Assert.Equal({Path.Combine(work.Root, "out", "1", wav & ".flac")}, Directory.GetFiles(Path.Combine(work.Root, "out", "1")))
            ' The number after %11% is the next output subfolder: out\1 was used, so it reads 2.
            Assert.EndsWith("%10%%11%2", File.ReadAllLines(work.C("ult.param.txt"))(0))
            Assert.Single(Directory.GetFiles(work.C("Resultados"), "comprime *.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub RestartRunsTheNextFolder()
        Using work As New WorkFolder()
            Dim first As String = StartChain(work)
            ' Showing a new form is the start after a restart, and its load runs the next step
            ' without any click.
            Dim form As New WindowsApplication1.Form1()
            form.Show()
            Dim nextFolder As String = File.ReadAllLines(work.C("dir.txt"))(0)
            Assert.NotEqual(first, nextFolder)
            Dim wav As String = Path.GetFileNameWithoutExtension(Directory.GetFiles(nextFolder)(0))
            Assert.Equal({Path.Combine(work.Root, "out", "2", wav & ".flac")}, Directory.GetFiles(Path.Combine(work.Root, "out", "2")))
            ' out\2 was used, so the counter moves from 2 to 3.
            Assert.EndsWith("%10%%11%3", File.ReadAllLines(work.C("ult.param.txt"))(0))
            ' The log keeps every request, so the second restart makes two lines.
            Assert.Equal({"shutdown.exe /r", "shutdown.exe /r"}, work.ShutdownRequests(2))
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ChainEndsAfterTheLastFolder()
        Using work As New WorkFolder()
            Dim first As String = StartChain(work)
            Dim last As String = Path.Combine(work.Root, "wav", If(first.EndsWith("x"), "y", "x"))
            ' Naming the last subfolder as the one just converted leaves nothing after it.
            File.WriteAllText(work.C("dir.txt"), last & vbCrLf)
            ' Armed before Show because the load opens a modal box that would block the test.
            Dim message = WorkFolder.CloseNextMessageBox()
            Dim form As New WindowsApplication1.Form1()
            form.Show()
            Assert.Equal("El parametro rtextbox es nulo", message())
            Assert.Empty(Directory.GetFiles(Path.Combine(work.Root, "out", "2")))
            ' Waits for a second request but expects none, so no restart follows the end.
            Assert.Single(work.ShutdownRequests(2))
            form.Close()
            ' Closing saves the settings without the chain marker.
            Assert.DoesNotContain("%10%", File.ReadAllText(work.C("ult.param.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub AnEmptyDirFileEndsTheChainWithAPowerOff()
        Using work As New WorkFolder()
            ' The %10%%11%2 tail marks a chain in progress, while the empty dir.txt gives it no
            ' folder.
            File.WriteAllText(work.C("ult.param.txt"), "/data/wav%1%/usr/bin/flac%2%/data/out%3%flac%4%-f %infile -o %outfile%5%%7%%10%%11%2" & vbCrLf)
            File.WriteAllText(work.C("dir.txt"), "")
            Dim form As New WindowsApplication1.Form1()
            form.Show()
            ' With no folder left, the chain asks for a power-off instead of a restart.
            Assert.Equal({"shutdown.exe /s"}, work.ShutdownRequests(1))
            Assert.DoesNotContain("%10%", File.ReadAllText(work.C("ult.param.txt")))
            form.Close()
        End Using
    End Sub
End Class
