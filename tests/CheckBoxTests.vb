''' <summary>
''' Checks that checking CheckBox2 or CheckBox3 clears the other and switches Label10 between output
''' and input format text, going compress, decompress, compress so that each direction follows the
''' other.
''' </summary>
Public Class CheckBoxTests

    <Fact>
    Public Sub CheckingOneModeUnchecksTheOther()
        Using work As New WorkFolder()
            Dim form As New WindowsApplication1.Form1()
            form.Show()
            For Each compress As Boolean In {True, False, True}
                If compress Then form.CheckBox2.Checked = True Else form.CheckBox3.Checked = True
                Assert.Equal(compress, form.CheckBox2.Checked)
                Assert.Equal(Not compress, form.CheckBox3.Checked)
                Assert.Equal(If(compress, "Formato de salida:", "Formato de entrada:"), form.Label10.Text)
            Next
            form.Close()
        End Using
    End Sub
End Class
