''' <summary>
''' A temporary working folder for one test, made the current folder. Under MONO_IOMAP=all the
''' program's C:\ paths are files in its folder "C:", which holds puntobats and Resultados as on
''' Windows.
''' </summary>
Public Class WorkFolder
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly previous As String = Environment.CurrentDirectory

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Root, "C:", "puntobats"))
        Directory.CreateDirectory(Path.Combine(Root, "C:", "Resultados"))
        Environment.CurrentDirectory = Root
    End Sub

    ''' <summary>The path of a file or folder under C:\ here.</summary>
    Public Function C(ByVal name As String) As String
        Return Path.Combine(Root, "C:", name)
    End Function

    ''' <summary>Makes a folder under the working folder, with the given .wav files in it.</summary>
    Public Function Folder(ByVal name As String, ParamArray wavs As String()) As String
        Dim full As String = Path.Combine(Root, name)
        Directory.CreateDirectory(full)
        For Each wav As String In wavs
            WriteWav(Path.Combine(full, wav))
        Next
        Return full
    End Function

    ''' <summary>A short 16-bit mono PCM .wav file of a tone.</summary>
    Private Shared Sub WriteWav(ByVal file As String)
        Dim samples As Integer = 8000
        Using w As New BinaryWriter(System.IO.File.Create(file))
            w.Write("RIFF".ToCharArray()) : w.Write(36 + samples * 2) : w.Write("WAVEfmt ".ToCharArray())
            w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(1)) : w.Write(8000) : w.Write(16000)
            w.Write(CShort(2)) : w.Write(CShort(16)) : w.Write("data".ToCharArray()) : w.Write(samples * 2)
            For i As Integer = 0 To samples - 1
                w.Write(CShort(Math.Sin(i / 4.0) * 8000))
            Next
        End Using
    End Sub

    ''' <summary>Closes the next message box that opens and returns its text.</summary>
    Public Shared Function CloseNextMessageBox() As Func(Of String)
        Dim text As String = Nothing
        Dim timer As New Timer() With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If Not TypeOf f Is WindowsApplication1.Form1 Then
                                           text = MessageText(f)
                                           timer.Stop()
                                           f.Close()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Return Function() text
    End Function

    Private Shared Function MessageText(ByVal box As Form) As String
        For Each field As Reflection.FieldInfo In box.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If field.FieldType Is GetType(String) AndAlso field.Name.Contains("text") Then Return field.GetValue(box)
        Next
        Return box.Text
    End Function

    ''' <summary>The requests in shutdown.log, once it holds count of them: shutdown.exe runs apart from the program.</summary>
    Public Function ShutdownRequests(ByVal count As Integer) As String()
        Dim log As String = Path.Combine(Root, "shutdown.log")
        For i As Integer = 1 To 50
            If File.Exists(log) AndAlso File.ReadAllLines(log).Length >= count Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return File.ReadAllLines(log)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = previous
        Directory.Delete(Root, True)
    End Sub
End Class
