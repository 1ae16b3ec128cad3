''' <summary>
''' Drives Form1 end to end through its fields and buttons: Fill sets origin, codec, output folder,
''' extension and parameters and chooses the direction, Run clicks Button3, and AssertListed
''' compares the grid with the tail of C:\Resultados.txt. The tests cover compressing, a round trip
''' back to .wav, clearing the output folder through the CheckBox4 setting saved on close, timing
''' Button6's batch, and an empty codec stopping the run before any batch file is written.
''' </summary>
Public Class RunTests

    ''' <summary>Fills the form's fields as a user would and clicks Run!.</summary>
    Friend Shared Function Run(ByVal origin As String, ByVal output As String, ByVal parameters As String, ByVal compress As Boolean, Optional ByVal codec As String = "/usr/bin/flac") As WindowsApplication1.Form1
        Dim form = Fill(origin, output, parameters, compress, codec)
        ' The callers read results straight after this, so the click returns only once the run has
        ' finished.
        form.Button3.PerformClick()
        Return form
    End Function

    Friend Shared Function Fill(ByVal origin As String, ByVal output As String, ByVal parameters As String, ByVal compress As Boolean, Optional ByVal codec As String = "/usr/bin/flac") As WindowsApplication1.Form1
        Dim form As New WindowsApplication1.Form1()
        form.Show()
        form.TextBox1.Text = origin
        form.TextBox2.Text = codec
        form.TextBox4.Text = output
        form.TextBox5.Text = "flac"
        form.TextBox3.Text = parameters
        ' Checking only one box relies on the form clearing the other.
        If compress Then form.CheckBox2.Checked = True Else form.CheckBox3.Checked = True
        Return form
    End Function

    ''' <summary>The grid and C:\Resultados.txt list exactly these output files, each with its size and a time.</summary>
    Friend Shared Sub AssertListed(ByVal results As String(), ByVal form As WindowsApplication1.Form1, ByVal output As String, ByVal ParamArray names As String())
        Dim listed As New List(Of String)
        For Each row As DataGridViewRow In form.DataGridView1.Rows
            ' Cell 0 holds the file name relative to the output folder, and cell 1 must equal that
            ' file's real length.
            Dim size As String = New FileInfo(Path.Combine(output, row.Cells(0).Value)).Length.ToString()
            Assert.Equal(size, row.Cells(1).Value)
            ' Cell 3 is a time that must parse as a positive number.
            Assert.True(Double.Parse(row.Cells(3).Value) > 0)
            Assert.Equal(row.Cells(0).Value & "," & size & "," & row.Cells(2).Value & "," & row.Cells(3).Value, results(results.Length - names.Length + listed.Count))
            listed.Add(row.Cells(0).Value)
        Next
        ' Grid order is not checked, so callers must pass the names already sorted.
        listed.Sort()
        Assert.Equal(names, listed)
    End Sub

    <Fact>
    Public Sub RunCompressesEveryWavFile()
        Using work As New WorkFolder()
            Dim output As String = work.Folder("out")
            Dim form = Run(work.Folder("wav", "a.wav", "b.wav"), output, "-f %infile -o %outfile", True)
            Dim results As String() = File.ReadAllLines(work.C("Resultados.txt"))
            ' The first line of the results names the direction of the run.
            Assert.Equal("comprime", results(0))
            AssertListed(results, form, output, "a.flac", "b.flac")
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub RunDecompressesBackToWav()
        Using work As New WorkFolder()
            Dim flacs As String = work.Folder("flac")
            Run(work.Folder("wav", "a.wav", "b.wav"), flacs, "-f %infile -o %outfile", True).Close()
            Dim output As String = work.Folder("back")
            Dim form = Run(flacs, output, "-d -f %infile -o %outfile", False)
            Dim results As String() = File.ReadAllLines(work.C("Resultados.txt"))
            Assert.Equal("descomprime", results(0))
            AssertListed(results, form, output, "a.wav", "b.wav")
            ' Decoding the .flac must give back the original .wav byte for byte.
            Assert.Equal(File.ReadAllBytes(Path.Combine(work.Root, "wav", "a.wav")), File.ReadAllBytes(Path.Combine(output, "a.wav")))
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub DeleteOutputFolderRemovesOldFiles()
        Using work As New WorkFolder()
            Dim output As String = work.Folder("out")
            File.WriteAllText(Path.Combine(output, "old.flac"), "old")
            Dim form As New WindowsApplication1.Form1()
            form.Show()
            form.CheckBox4.Checked = True
            ' Closing saves CheckBox4 in ult.param.txt, so the form that Run opens starts with it
            ' checked.
            form.Close()
            form = Run(work.Folder("wav", "a.wav"), output, "-f %infile -o %outfile", True)
            Assert.False(File.Exists(Path.Combine(output, "old.flac")))
            AssertListed(File.ReadAllLines(work.C("Resultados.txt")), form, output, "a.flac")
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub TestTimesAnEmptyBatch()
        Using work As New WorkFolder()
            Dim form As New WindowsApplication1.Form1()
            form.Show()
            form.Button6.PerformClick()
            ' An empty batch still adds one row, whose first cell is an elapsed time of zero or
            ' more.
            Assert.Equal(1, form.DataGridView1.Rows.Count)
            Assert.True(Double.Parse(form.DataGridView1.Rows(0).Cells(0).Value) >= 0)
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AnEmptyFieldStopsTheRun()
        Using work As New WorkFolder()
            Dim output As String = work.Folder("out")
            ' Armed before Run because the modal message box would block the click.
            Dim message = WorkFolder.CloseNextMessageBox()
            Dim form = Run(work.Folder("wav", "a.wav"), output, "-f %infile -o %outfile", True, codec:="")
            Assert.Equal("Debera seleccionar un codec", message())
            Assert.Empty(Directory.GetFiles(output))
            ' The run stops before the batch file is written in puntobats.
            Assert.False(File.Exists(work.C("puntobats/Test.bat")))
            form.Close()
        End Using
    End Sub
End Class
