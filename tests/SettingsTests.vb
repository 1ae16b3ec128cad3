<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SettingsTests

    <Fact>
    Public Sub SettingsSurviveARestart()
        Using work As New WorkFolder()
            File.WriteAllText(work.C("ult.param.txt"), "/data/wav%1%/usr/bin/flac%2%/data/out%3%flac%4%-f %infile -o %outfile%5%%7%%9%" & vbCrLf)
            Dim form As New WindowsApplication1.Form1()
            form.Show()
            Assert.Equal("/data/wav", form.TextBox1.Text)
            Assert.Equal("/usr/bin/flac", form.TextBox2.Text)
            Assert.Equal("/data/out", form.TextBox4.Text)
            Assert.Equal("flac", form.TextBox5.Text)
            Assert.Equal("-f %infile -o %outfile", form.TextBox3.Text)
            Assert.False(form.CheckBox1.Checked)
            Assert.True(form.CheckBox2.Checked)
            Assert.False(form.CheckBox3.Checked)
            Assert.True(form.CheckBox4.Checked)

            form.TextBox5.Text = "fla"
            form.CheckBox1.Checked = True
            form.Close()
            ' The edited extension appears in its place, and %6% is added for CheckBox1.
            Assert.Equal("/data/wav%1%/usr/bin/flac%2%/data/out%3%fla%4%-f %infile -o %outfile%5%%6%%7%%9%", File.ReadAllLines(work.C("ult.param.txt"))(0))
        End Using
    End Sub
End Class
