Imports System.ComponentModel
Imports System.Math
Imports System.Text
Imports System.IO
Public Class Form1
    ''' <summary>
    ''' Win32 imports for opening a process with query rights and reading its exit code.
    ''' PROCESS_QUERY_INFORMATION is the access right such a query needs, and STATUS_PENDING is the
    ''' exit code Windows reports for a process that is still running.
    ''' </summary>
    Private Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Long, ByVal bInheritHandle As Long, ByVal dwProcessId As Long) As Long
    Private Declare Function GetExitCodeProcess Lib "kernel32" (ByVal hProcess As Long, ByVal lpExitCode As Long) As Long
    Private Const STATUS_PENDING = &H103&   ' // De winbase.h
    Private Const PROCESS_QUERY_INFORMATION = &H400
    ''' <summary>
    ''' Stop flag shared by every run loop: 0 lets each file run, and 1 (set only by Button5) makes
    ''' the loops skip the remaining files. Button3, Button7 and restarteo put it back to 0 when
    ''' they finish, and Button7 and restarteo also clear it before starting.
    ''' </summary>
    Dim bandera As Integer
    ''' <summary>
    ''' Folder counter for the reboot chain, kept as text. Button7 sets it to 1 and Form1_Load reads
    ''' it back from the settings line. It names the output subfolder (TextBox4\&lt;counter&gt;) for
    ''' the current pass, and arithmetic on it relies on VB converting the text to a number.
    ''' </summary>
    Dim contsal As String
    ''' <summary>
    ''' Suffix that FormClosing appends to the settings line. It is empty after Form1_Load and
    ''' becomes "%10%%11%" plus the next counter just before a chained restart, so the save that
    ''' runs when Windows closes the form keeps the chain marker.
    ''' </summary>
    Dim guar10 As String
    ''' <summary>
    ''' Picks the source folder. The dialog is seeded with the current text, so cancelling hands the
    ''' same path back and leaves the text box as it was.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        FolderBrowserDialog1.SelectedPath = TextBox1.Text
        FolderBrowserDialog1.ShowDialog()
        TextBox1.Text = FolderBrowserDialog1.SelectedPath.ToString
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        OpenFileDialog1.InitialDirectory = TextBox2.Text
        ' A cancelled dialog leaves the current codec in place.
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            TextBox2.Text = OpenFileDialog1.FileName.ToString
        End If
    End Sub

    ''' <summary>
    ''' Runs the codec once per file at the top level of the source folder and reports the results.
    ''' After four checks on the inputs it takes the compress branch (.wav to the chosen extension)
    ''' or the decompress branch (that extension to .wav), whichever box is ticked; the
    ''' CheckedChanged handlers keep at most one ticked, and with neither ticked nothing runs. Each
    ''' branch has a timing pass that fills Tiempos, then a listing pass over the output folder that
    ''' shows name, size, extension and time in the grid and writes them to C:\Resultados.txt.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim txtsalida, txtsalida_Test, Rtextbox, txtbat As String
        Dim Carcompresor, InfileP, OutFileP As String
        Dim Carorigen As String
        Dim Carsalida As String
        ' Index into Tiempos. It counts the files actually run in the timing pass and is reset to
        ' 0 for the listing pass, which reads the times back in the same order.
        Dim interr As Integer
        Dim Timetotal As Stopwatch
        Dim Tiempos As String()

        ' ReDim (200) gives indices 0 to 200, so there are 201 time slots to start with. The loops
        ' grow the array when there are more files.
        ReDim Tiempos(200)
        interr = 0
        ' Each required field is checked in turn: source folder, codec path, output folder,
        ' extension. The first empty one shows its message from the Else branches at the bottom
        ' and moves focus to the control that fills it; in that case nothing is run or written.
        If TextBox1.Text <> "" Then
            If TextBox2.Text <> "" Then
                If TextBox4.Text <> "" Then
                    If TextBox5.Text <> "" Then
                        ''''''''''''''''''''''''comprimir'''''''''''''''''''''''''''''
                        If CheckBox2.Checked = True Then
                            ' The first two characters of the codec path, such as "C:" from
                            ' "C:\codecs\enc.exe", go on a line of their own at the top of each
                            ' batch, which switches cmd to the codec's drive. The path needs at
                            ' least two characters, or Substring throws before any Try is entered.
                            Carcompresor = TextBox2.Text.Substring(0, 2)
                            ' The codec path is wrapped in double quotes (Chr(34)) so that a path
                            ' with spaces stays one argument.
                            txtsalida = "" & Chr(34) & TextBox2.Text & Chr(34) & ""
                            ' These open a quote but do not close it. The closing quote is added
                            ' after the file name when the template is filled, which gives
                            ' "D:\wav\a.wav" as one quoted path.
                            InfileP = "" & Chr(34) & TextBox1.Text
                            OutFileP = "" & Chr(34) & TextBox4.Text

                            DataGridView1.Rows.Clear()  'para que el grid siempre lo iniciemos vacio

                            ' Controls that change the inputs are locked for the run. Button5 is
                            ' left enabled, so Stop! can still be clicked while the loop's
                            ' DoEvents runs. Everything is unlocked after both branches, at the
                            ' end of the method.
                            Button1.Enabled = False
                            Button2.Enabled = False
                            Button3.Enabled = False
                            Button4.Enabled = False
                            TextBox3.ReadOnly = True
                            TextBox5.ReadOnly = True
                            CheckBox1.Enabled = False
                            CheckBox2.Enabled = False
                            CheckBox3.Enabled = False

                            ' GetFiles patterns: the timing pass reads Carorigen from the source
                            ' folder, and the listing pass reads Carsalida from the output folder.
                            ' With extension "flac" they are *.wav and *.flac.
                            Carorigen = "*.wav"
                            Carsalida = "*." & TextBox5.Text

                            ' With CheckBox4 ticked, every file in the output folder is deleted
                            ' first, so the listing pass sees only what this run produces. The
                            ' deletion goes through Test.bat, which the loop then overwrites for
                            ' the first file, and /Q stops del from asking for confirmation.
                            If CheckBox4.Checked = True Then
                                Dim swscr As New StreamWriter("C:\puntobats\Test.bat", False, Encoding.GetEncoding(437))
                                ' For output folder E:\out this writes the line: del "E:\out"\*.*
                                ' /Q
                                swscr.WriteLine("del " & Chr(34) & TextBox4.Text & Chr(34) & "\*.* /Q")
                                swscr.Flush()
                                swscr.Dispose()
                                swscr.Close()
                                '' pongo en ejecucion el archivo bat
                                Dim WSshell As Object
                                WSshell = CreateObject("WScript.Shell")
                                ' Window style 7 starts the batch minimized without taking focus.
                                ' A true third argument makes Run wait until the batch ends, so
                                ' the deletion finishes before any file is encoded.
                                WSshell.Run("C:\puntobats\Test.bat", 7, 1)
                            End If

                            ' One Try covers the whole loop. An exception on any file ends the
                            ' pass, shows the notice and the exception text, and leaves the times
                            ' already stored in Tiempos for the listing pass.
                            Try
                                interr = 0
                                ' Only files directly in the source folder that match the pattern
                                ' are taken; subfolders are handled by Button7 and restarteo.
                                For Each archivo As String In Directory.GetFiles(TextBox1.Text, Carorigen, SearchOption.TopDirectoryOnly)
                                    ' When bandera is 1 (set by Button5), the remaining files are
                                    ' still looped over but not run, and they get no time.
                                    ' Handles a Stop! click made while the previous file ran.
                                    Application.DoEvents()
                                    If bandera = 0 Then
                                        ''''''' ''''''''
                                        Dim infil As New FileInfo(archivo)
                                        ' Test.bat is recreated for every file (append is False),
                                        ' so it only ever holds the current command, written in
                                        ' code page 437. C:\puntobats must exist; otherwise
                                        ' creating the writer throws and the Catch below ends the
                                        ' pass.
                                        Dim fs As New StreamWriter("C:\puntobats\Test.bat", False, Encoding.GetEncoding(437))
                                        ' Filling the template: with TextBox3 = "-8 %infile -o
                                        ' %outfile", source D:\wav, file a.wav, output E:\out and
                                        ' extension flac, Rtextbox becomes -8 "D:\wav\a.wav" -o
                                        ' %outfile, and the next line turns that into -8
                                        ' "D:\wav\a.wav" -o "E:\out\a.flac". Every occurrence of
                                        ' each placeholder is replaced.
                                        Rtextbox = TextBox3.Text.Replace("%infile", InfileP & "\" & infil.Name.ToString & Chr(34))
                                        ' The output name is the input name with ".wav" replaced
                                        ' by the new extension. Replace matches case exactly and
                                        ' acts on every occurrence of ".wav" in the name.
                                        txtsalida_Test = Rtextbox.Replace("%outfile", OutFileP & "\" & infil.Name.ToString.Replace(".wav", "." & TextBox5.Text) & Chr(34))


                                        ' Both branches write the same batch, and a ticked
                                        ' CheckBox1 adds a final pause line that keeps the console
                                        ' open until a key is pressed. Because Run waits for the
                                        ' batch, that wait counts in the file's time.
                                        If CheckBox1.Checked = False Then
                                            ' The batch holds the drive line, then the quoted
                                            ' codec followed by the filled template, e.g. C: on
                                            ' one line and "C:\codecs\enc.exe" -8 "D:\wav\a.wav"
                                            ' -o "E:\out\a.flac" on the next. The trailing
                                            ' vbNewLine plus WriteLine leaves a blank line at the
                                            ' end.
                                            txtbat = Carcompresor & vbNewLine & txtsalida & " " & txtsalida_Test & vbNewLine
                                            fs.WriteLine(txtbat)
                                            fs.Flush()
                                            fs.Close()
                                            fs.Dispose()
                                        ElseIf (CheckBox1.Checked = True) Then
                                            txtbat = Carcompresor & vbNewLine & txtsalida & " " & txtsalida_Test & vbNewLine & "pause"
                                            fs.WriteLine(txtbat)
                                            fs.Flush()
                                            fs.Close()
                                            fs.Dispose()
                                        End If
                                        ' A new WScript.Shell COM object is created for each file.
                                        ' It is late-bound through Object, so Run is resolved at
                                        ' run time.
                                        Dim WSshell As Object
                                        WSshell = CreateObject("WScript.Shell")

                                        ' The stopwatch spans only the Run call, and Run waits for
                                        ' the batch. The time therefore includes starting cmd, the
                                        ' drive change and the codec itself; Button6 measures the
                                        ' cost of an empty batch on its own.
                                        Timetotal = Stopwatch.StartNew()
                                        WSshell.Run("C:\puntobats\Test.bat", 7, 1)
                                        Timetotal.Stop()

                                        ' Whole milliseconds held as a Double.
                                        Dim calculo As Double = Timetotal.ElapsedMilliseconds
                                        ' Example: the 202nd file has interr 201, which is above
                                        ' UBound 200, so the array is grown to index 201 and keeps
                                        ' the earlier times.
                                        If interr > UBound(Tiempos) Then ReDim Preserve Tiempos(interr)
                                        ' 2345 ms becomes "2.345", formatted with the current
                                        ' culture's decimal separator.
                                        Tiempos(interr) = (calculo / 1000).ToString
                                        interr = interr + 1
                                    End If
                                Next
                            Catch ex As Exception
                                ' Two message boxes appear: a fixed Spanish notice that running
                                ' the files failed, then the exception text.
                                MsgBox("hay error con la ejecucion de los ficheros")
                                MsgBox(ex.Message.ToString)
                            End Try

                            ''''''''''''''''rellenamos el datagrid y el fichero de resultados''''''''''''''''''''''''''''''
                            Try
                                ' Listing pass: times are matched to output files by position
                                ' only, so the n-th file GetFiles returns from the output folder
                                ' gets the n-th recorded time. The pairing holds when both
                                ' listings come back in the same order and each input produced
                                ' exactly one output.
                                interr = 0
                                ' C:\Resultados.txt is overwritten on every run. Using disposes
                                ' the writer even when the loop throws.
                                Using fso As New StreamWriter("C:\Resultados.txt", False, Encoding.GetEncoding(437))

                                    ' CheckBox2 is disabled throughout this branch, so the test
                                    ' holds and the header "comprime" plus a dashed rule is
                                    ' written before the file lines.
                                    If CheckBox2.Checked = True Then
                                        fso.WriteLine("comprime")
                                        fso.WriteLine("--------")
                                    End If

                                    ' Output files matching *.<extension> at the top of the output
                                    ' folder. This includes files left by earlier runs when
                                    ' CheckBox4 is not ticked.
                                    For Each archsal As String In Directory.GetFiles(TextBox4.Text, Carsalida, SearchOption.TopDirectoryOnly)
                                        Dim infil As New FileInfo(archsal)
                                        Dim Inforesult As String()
                                        ' If there are more output files than recorded times, the
                                        ' array is grown and the extra rows get Nothing, which
                                        ' shows as an empty cell and an empty last field in the
                                        ' text line.
                                        If interr > UBound(Tiempos) Then ReDim Preserve Tiempos(interr)
                                        ' One row per file: name, size in bytes, extension with
                                        ' its dot, and seconds. This order matches the four
                                        ' columns set up in Form1_Load.
                                        Inforesult = New String() {infil.Name.ToString, infil.Length.ToString, infil.Extension.ToString, Tiempos(interr)}
                                        ''des salida en el datagrid
                                        DataGridView1.Rows.Add(Inforesult)
                                        ''des salida al archivo .txt
                                        fso.WriteLine(infil.Name.ToString & "," & infil.Length.ToString & "," & infil.Extension.ToString & "," & Tiempos(interr))
                                        interr = interr + 1
                                    Next
                                    fso.Flush()
                                    fso.Close()
                                End Using
                            Catch ex As Exception
                                ' Any failure opening the results file or listing the output
                                ' folder ends up here, for example a missing output folder. Rows
                                ' already added to the grid stay.
                                MsgBox("hay error con el guardado")
                            End Try
                        End If

                        ''''''''''''''''''''''''descomprimir''''''''''''''''''''''''''''''''''''''
                        If CheckBox3.Checked = True Then
                            ' Decompress branch: the same steps as the compress branch, with the
                            ' file patterns swapped.
                            Carcompresor = TextBox2.Text.Substring(0, 2)
                            txtsalida = "" & Chr(34) & TextBox2.Text & Chr(34) & ""
                            InfileP = "" & Chr(34) & TextBox1.Text
                            OutFileP = "" & Chr(34) & TextBox4.Text

                            DataGridView1.Rows.Clear()   ''para que el gris siempre lo iniciemos vacio

                            ' Here the timing pass reads *.<extension> from the source folder and
                            ' the listing pass reads *.wav from the output folder.
                            Carsalida = "*.wav"
                            Carorigen = "*." & TextBox5.Text

                            ' The same clearing of the output folder as in the compress branch,
                            ' again through Test.bat.
                            If CheckBox4.Checked = True Then
                                Dim swscr As New StreamWriter("C:\puntobats\Test.bat", False, Encoding.GetEncoding(437))
                                swscr.WriteLine("del " & Chr(34) & TextBox4.Text & Chr(34) & "\*.* /Q")
                                swscr.Flush()
                                swscr.Dispose()
                                swscr.Close()
                                '' pongo en ejecucion el archivo bat
                                Dim WSshell As Object
                                WSshell = CreateObject("WScript.Shell")
                                WSshell.Run("C:\puntobats\Test.bat", 7, 1)
                            End If

                            Try
                                interr = 0
                                For Each archivo As String In Directory.GetFiles(TextBox1.Text, Carorigen, SearchOption.TopDirectoryOnly)
                                    ' Lets a Stop! click reach Button5_Click between files, as in
                                    ' the compress loop.
                                    Application.DoEvents()
                                    If bandera = 0 Then

                                        Dim infil As New FileInfo(archivo)
                                        ' Test.bat is rewritten for this file, as in the compress
                                        ' loop.
                                        Dim fs As New StreamWriter("C:\puntobats\Test.bat", False, Encoding.GetEncoding(437))
                                        Rtextbox = TextBox3.Text.Replace("%infile", InfileP & "\" & infil.Name.ToString & Chr(34))
                                        ' The output name swaps the chosen extension back to .wav:
                                        ' with extension flac, "a.flac" becomes "a.wav". The
                                        ' search text includes the dot, so the extension is
                                        ' replaced only where it follows a dot.
                                        txtsalida_Test = Rtextbox.Replace("%outfile", OutFileP & "\" & infil.Name.ToString.Replace("." & TextBox5.Text, ".wav") & Chr(34))
                                        If CheckBox1.Checked = False Then
                                            txtbat = Carcompresor & vbNewLine & txtsalida & " " & txtsalida_Test & vbNewLine
                                            fs.WriteLine(txtbat)
                                            fs.Flush()
                                            fs.Close()
                                            fs.Dispose()
                                        ElseIf (CheckBox1.Checked = True) Then
                                            txtbat = Carcompresor & vbNewLine & txtsalida & " " & txtsalida_Test & vbNewLine & "pause"
                                            fs.WriteLine(txtbat)
                                            fs.Flush()
                                            fs.Close()
                                            fs.Dispose()
                                        End If
                                        Dim WSshell As Object
                                        WSshell = CreateObject("WScript.Shell")

                                        ' Timed the same way as in the compress loop: the span of
                                        ' a waiting Run call.
                                        Timetotal = Stopwatch.StartNew()
                                        WSshell.Run("C:\puntobats\Test.bat", 7, 1)
                                        Timetotal.Stop()
                                        Dim calculo As Double = Timetotal.ElapsedMilliseconds
                                        If interr > UBound(Tiempos) Then ReDim Preserve Tiempos(interr)
                                        Tiempos(interr) = (calculo / 1000).ToString
                                        interr = interr + 1
                                    End If
                                Next
                            Catch ex As Exception
                                MsgBox("hay error con la ejecucion de los ficheros")
                                MsgBox(ex.Message.ToString)
                            End Try


                            ''''''''''''''''''''''rellenamos el datagrid y el fichero de resultados
                            Try
                                ' Listing pass for the decoded files; the time index starts again
                                ' at the first slot.
                                interr = 0
                                Using fso As New StreamWriter("C:\Resultados.txt", False, Encoding.GetEncoding(437))
                                    ' The header reads "descomprime" when the box is still ticked
                                    ' at this point.
                                    If CheckBox3.Checked = True Then
                                        fso.WriteLine("descomprime")
                                        fso.WriteLine("--------")
                                    End If

                                    ' Decoded .wav files in the output folder, paired with times
                                    ' by position as in the compress branch.
                                    For Each archsal As String In Directory.GetFiles(TextBox4.Text, Carsalida, SearchOption.TopDirectoryOnly)
                                        Dim infil As New FileInfo(archsal)
                                        Dim Inforesult As String()
                                        If interr > UBound(Tiempos) Then ReDim Preserve Tiempos(interr)
                                        Inforesult = New String() {infil.Name.ToString, infil.Length.ToString, infil.Extension.ToString, Tiempos(interr)}
                                        ''salida en el datagrid
                                        DataGridView1.Rows.Add(Inforesult)
                                        ''salida en el archivo de resultados
                                        fso.WriteLine(infil.Name.ToString & "," & infil.Length.ToString & "," & infil.Extension.ToString & "," & Tiempos(interr))
                                        interr = interr + 1
                                    Next
                                    fso.Flush()
                                    fso.Close()
                                End Using
                            Catch ex As Exception
                                MsgBox("hay error con el guardado")
                            End Try
                        End If
                        ' Reached after either branch, or after none if neither box was ticked.
                        ' The inputs are unlocked again.
                        Button1.Enabled = True
                        Button2.Enabled = True
                        Button3.Enabled = True
                        Button4.Enabled = True
                        TextBox3.ReadOnly = False
                        TextBox5.ReadOnly = False
                        CheckBox1.Enabled = True
                        CheckBox2.Enabled = True
                        CheckBox3.Enabled = True
                        ' A Stop! click still queued is handled here, then the flag is cleared so
                        ' that the next run processes every file.
                        Application.DoEvents()
                        bandera = 0

                    Else
                        ' Validation messages, innermost first: blank extension, no output folder,
                        ' no codec, no source folder. Each one moves focus to the control that
                        ' supplies the missing value.
                        MsgBox("El formato de salida se encuentra en blanco")
                        TextBox5.Select()
                    End If
                Else
                    MsgBox("Debera seleccinar un directorio de salida")
                    Button4.Select()
                End If
            Else
                MsgBox("Debera seleccionar un codec")
                Button2.Select()
            End If
        Else
            MsgBox("Debera seleccionar una Carpeta de origen")
            Button1.Select()
        End If
    End Sub


    ''' <summary>
    ''' Picks the output folder, seeded with the current text in the same way as Button1.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        FolderBrowserDialog1.SelectedPath = TextBox4.Text
        FolderBrowserDialog1.ShowDialog()
        TextBox4.Text = FolderBrowserDialog1.SelectedPath.ToString
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim txtpausa, txtcomprime, txtdescomprime, txtdelsalida As String
        txtpausa = ""
        txtcomprime = ""
        txtdescomprime = ""
        txtdelsalida = ""
        ' Each ticked box adds its own marker (%6% pause, %7% compress, %8% decompress, %9% clear
        ' output). An unticked box adds nothing, and Load only tests whether a marker is present.
        If CheckBox1.Checked Then
            txtpausa = "%6%"
        End If
        If CheckBox2.Checked Then
            txtcomprime = "%7%"
        End If
        If CheckBox3.Checked Then
            txtdescomprime = "%8%"
        End If
        If CheckBox4.Checked Then
            txtdelsalida = "%9%"
        End If

        ' The file is overwritten. Code page 437 is used for every file this form reads and
        ' writes, so the reader in Form1_Load decodes it the same way.
        Dim fs As New StreamWriter("C:\ult.param.txt", False, Encoding.GetEncoding(437))
        ' Example line for compress with clearing: D:\wav%1%C:\enc.exe%2%E:\out%3%flac%4%-8
        ' %infile -o %outfile%5%%7%%9%. guar10 adds %10%%11%<counter> only while a chained restart
        ' is under way.
        fs.WriteLine(TextBox1.Text & "%1%" & TextBox2.Text & "%2%" & TextBox4.Text & "%3%" & TextBox5.Text & "%4%" & TextBox3.Text & "%5%" & txtpausa & txtcomprime & txtdescomprime & txtdelsalida & guar10)
        fs.Flush()
        fs.Close()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim punt1, punt2, punt3, punt4, punt5, punt11 As Integer
        punt1 = 0
        punt2 = 0
        punt3 = 0
        punt4 = 0
        punt5 = 0
        punt11 = 0
        ' guar10 starts empty at every start, so FormClosing writes no chain marker unless a
        ' chained pass in this session sets it.
        guar10 = ""
        ' Four columns, named in the order name, size, extension, time, which is the order used by
        ' the result rows.
        DataGridView1.ColumnCount = 4


        'leemos fichero para llenar los texbox

        With DataGridView1
            .Columns(0).Name = "Nombre"
            .Columns(1).Name = "Tamaño - bytes"
            .Columns(2).Name = "Extensión"
            .Columns(3).Name = "Tiempo"
            ' Clicking a cell selects the whole row.
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End With
        ' A new session starts with no stop request.
        bandera = 0


        ' Dir returns an empty string for a missing file, and VB compares Nothing as equal to an
        ' empty string, so this is a plain existence test.
        If Dir("C:\ult.param.txt") <> Nothing Then
            Dim sr As New StreamReader("C:\ult.param.txt", Encoding.GetEncoding(437))
            Dim symbolos As String
            ' Only the first line is read, because every save writes the whole setting set as one
            ' line. An empty file, or a line missing any of %1% to %5%, makes the calls below
            ' throw.
            symbolos = sr.ReadLine
            sr.Dispose()
            sr.Close()
            ' Each IndexOf finds the first occurrence of its marker and returns -1 when the marker
            ' is missing.
            punt1 = symbolos.IndexOf("%1%")
            punt2 = symbolos.IndexOf("%2%")
            punt3 = symbolos.IndexOf("%3%")
            punt4 = symbolos.IndexOf("%4%")
            punt5 = symbolos.IndexOf("%5%")
            ' Position of the counter marker; it is only used when %10% is present.
            punt11 = symbolos.IndexOf("%11%")
            ' Flag markers only need to appear somewhere in the line; when one is absent, its
            ' checkbox is left as it is.
            If symbolos.IndexOf("%6%") <> -1 Then
                CheckBox1.CheckState = CheckState.Checked
            End If
            If symbolos.IndexOf("%7%") <> -1 Then
                CheckBox2.CheckState = CheckState.Checked
            End If
            If symbolos.IndexOf("%8%") <> -1 Then
                CheckBox3.CheckState = CheckState.Checked
            End If
            If symbolos.IndexOf("%9%") <> -1 Then
                CheckBox4.CheckState = CheckState.Checked
            End If
            ' Each marker is three characters long. For "D:\wav%1%C:\x.exe%2%...", punt1 = 6, the
            ' codec text starts at 9, punt2 = 17, and its length is 17 - 6 - 3 = 8.
            TextBox1.Text = symbolos.Substring(0, punt1)
            TextBox2.Text = symbolos.Substring(punt1 + 3, punt2 - punt1 - 3)
            TextBox4.Text = symbolos.Substring(punt2 + 3, punt3 - punt2 - 3)
            TextBox5.Text = symbolos.Substring(punt3 + 3, punt4 - punt3 - 3)
            ' The command template lies between %4% and %5%. Anything after %5% is flags and the
            ' optional counter.
            TextBox3.Text = symbolos.Substring(punt4 + 3, punt5 - punt4 - 3)
            ' The chain marker means the previous pass restarted Windows and the next subfolder is
            ' due.
            If symbolos.IndexOf("%10%") <> -1 Then
                ' "%11%" is four characters long, so the counter is everything after it: "3" from
                ' "...%9%%10%%11%3".
                contsal = symbolos.Substring(punt11 + 4)
                ' restarteo runs the whole next pass inside Load, before the window is first
                ' displayed, and may restart or power off Windows from there.
                restarteo()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Keeps compress and decompress exclusive and labels TextBox5 as the output format, since in
    ''' compress mode the extension names the files produced.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        ' Unticking CheckBox3 here fires its own handler, which sets the label to the input
        ' wording. The assignment below runs afterwards and wins.
        If CheckBox2.Checked And CheckBox3.Checked = True Then
            CheckBox3.CheckState = CheckState.Unchecked
        End If
        ' This also runs when the box is unticked, so the label changes on every click.
        Label10.Text = "Formato de salida:"
    End Sub

    ''' <summary>
    ''' Mirror of CheckBox2_CheckedChanged: in decompress mode the extension names the files read.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.Checked And CheckBox2.Checked = True Then
            CheckBox2.CheckState = CheckState.Unchecked
        End If
        Label10.Text = "Formato de entrada:"
    End Sub

    ''' <summary>
    ''' Stop! only raises the flag. The file already running finishes, and the loops skip the rest
    ''' once DoEvents lets this handler run.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        bandera = 1
    End Sub

    ''' <summary>
    ''' Times an empty batch through the same Test.bat and Run call the loops use. The result is the
    ''' fixed cost of starting cmd that every per-file time includes.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        'test archivo cmd de sistema
        Dim fs As New StreamWriter("C:\puntobats\Test.bat", False, Encoding.GetEncoding(437))
        ' Writes just an empty line, so the batch does nothing but start and exit.
        fs.WriteLine("")
        fs.Flush()
        fs.Close()
        fs.Dispose()
        Dim WSshell As Object
        WSshell = CreateObject("WScript.Shell")
        Dim Timetotal As Stopwatch
        Timetotal = Stopwatch.StartNew()
        ' Uses the same window style and waiting call as the real runs, so the cost matches
        ' theirs.
        WSshell.Run("C:\puntobats\Test.bat", 7, 1)
        Timetotal.Stop()
        Dim calculo As Double = Timetotal.ElapsedMilliseconds
        Dim Tiempos As String()
        ' The single value lands in the first grid column, under the name heading.
        Tiempos = New String() {(calculo / 1000).ToString}
        DataGridView1.Rows.Add(Tiempos)

    End Sub

    ''' <summary>
    ''' Chained version of Button3 for nested folders: each press handles one subfolder of the
    ''' source and then restarts Windows. It picks the first folder from a recursive listing,
    ''' records it in C:\dir.txt, writes outputs to TextBox4\1, saves the settings with counter 2
    ''' and the chain marker, and calls shutdown /r. On the next start, Form1_Load sees the marker
    ''' and restarteo carries on with the folder after the recorded one.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ''trabajar con directorios abajo'''
        Dim txtsalida, txtsalida_Test, Rtextbox, txtbat As String
        Dim Carcompresor, InfileP, OutFileP As String
        Dim Carorigen As String
        Dim Carsalida As String
        Dim interr As Integer
        Dim Timetotal As Stopwatch
        Dim Tiempos As String()
        Dim newdir As String

        ' 201 slots (0 to 200), grown by the loops when a subfolder holds more files.
        ReDim Tiempos(200)
        ' Clears any stop request left from an earlier run before starting.
        bandera = 0
        interr = 0
        ' Assigning the number 1 to the String field stores "1", the output subfolder for this
        ' first pass.
        contsal = 1


        If TextBox1.Text <> "" Then
            If TextBox2.Text <> "" Then
                If TextBox4.Text <> "" Then
                    If TextBox5.Text <> "" Then
                        ''''''''''''''''''''''''''Comprimir''''''''
                        If CheckBox2.Checked = True Then
                            ' The same batch pieces as in Button3. InfileP is set once the
                            ' subfolder is chosen below.
                            Carcompresor = TextBox2.Text.Substring(0, 2)
                            txtsalida = "" & Chr(34) & TextBox2.Text & Chr(34) & ""
                            OutFileP = "" & Chr(34) & TextBox4.Text

                            DataGridView1.Rows.Clear()  'para que el grid siempre lo iniciemos vacio

                            Button1.Enabled = False
                            Button2.Enabled = False
                            Button3.Enabled = False
                            Button4.Enabled = False
                            TextBox3.ReadOnly = True
                            TextBox5.ReadOnly = True
                            CheckBox1.Enabled = False
                            CheckBox2.Enabled = False
                            CheckBox3.Enabled = False

                            ' Compress patterns: .wav in, chosen extension out.
                            Carorigen = "*.wav"
                            Carsalida = "*." & TextBox5.Text
                            ''''''  ''  ''  '   ''  ''
                            If CheckBox4.Checked = True Then
                                ' Clearing uses its own del.bat and targets only this pass's
                                ' subfolder, e.g. del "E:\out"\1\*.* /Q, which leaves the outputs
                                ' of other passes in place.
                                Dim swscr As New StreamWriter("C:\puntobats\del.bat", False, Encoding.GetEncoding(437))
                                swscr.WriteLine("del " & Chr(34) & TextBox4.Text & Chr(34) & "\" & contsal & "\*.* /Q")
                                swscr.Flush()
                                swscr.Dispose()
                                swscr.Close()
                                '' pongo en ejecucion el archivo bat
                                Dim WSshell As Object
                                WSshell = CreateObject("WScript.Shell")
                                WSshell.Run("C:\puntobats\del.bat", 7, 1)
                                ' Releases the COM reference once the waiting Run has returned.
                                WSshell = Nothing
                            End If
                            ' C:\dir.txt is rewritten before the search and holds the one folder
                            ' chosen for this pass; restarteo reads it back to find where to
                            ' continue. Writing starts from an empty file, so with no subfolders
                            ' the file stays empty.
                            Dim buscardir As New StreamWriter("C:\dir.txt", False, Encoding.GetEncoding(437))
                            ' Only the first folder returned is recorded, although the loop still
                            ' walks the whole listing.
                            Dim primerdir As Boolean = False
                            ' Every nested folder is listed, but only the first one is kept and
                            ' recorded in C:\dir.txt as the chain's position. If there are no
                            ' subfolders, newdir stays Nothing, GetFiles throws, and the Catch
                            ' shows the error and skips the runs.
                            For Each directorio As String In My.Computer.FileSystem.GetDirectories(TextBox1.Text, FileIO.SearchOption.SearchAllSubDirectories)
                                If primerdir = False Then
                                    buscardir.WriteLine(directorio)
                                    newdir = directorio
                                    primerdir = True
                                End If

                            Next
                            ' Closed before any codec runs, so the recorded folder is on disk
                            ' before the restart.
                            buscardir.Close()

                            ' Opening quote for the chosen subfolder; the closing quote comes
                            ' after the file name in the template.
                            InfileP = "" & Chr(34) & newdir

                            Try
                                interr = 0
                                ' Only the chosen subfolder's own files are processed, not those
                                ' in the source folder itself or at deeper levels.
                                For Each archivo As String In Directory.GetFiles(newdir, Carorigen, SearchOption.TopDirectoryOnly)
                                    Application.DoEvents()
                                    ' Stop flag check, as in Button3.
                                    If bandera = 0 Then
                                        ''''''''''''''''' ''''''''
                                        Dim infil As New FileInfo(archivo)
                                        ' Test.bat is rewritten for each file; del.bat above is a
                                        ' separate file.
                                        Dim fs As New StreamWriter("C:\puntobats\Test.bat", False, Encoding.GetEncoding(437))
                                        Rtextbox = TextBox3.Text.Replace("%infile", InfileP & "\" & infil.Name.ToString & Chr(34))
                                        ' Outputs go into a numbered subfolder: with output E:\out
                                        ' and counter 1, a.wav becomes "E:\out\1\a.flac". The
                                        ' listing below reads TextBox4\<counter>, and a missing
                                        ' subfolder sends it to its Catch.
                                        txtsalida_Test = Rtextbox.Replace("%outfile", OutFileP & "\" & contsal & "\" & infil.Name.ToString.Replace(".wav", "." & TextBox5.Text) & Chr(34))


                                        If CheckBox1.Checked = False Then
                                            txtbat = Carcompresor & vbNewLine & txtsalida & " " & txtsalida_Test & vbNewLine
                                            fs.WriteLine(txtbat)
                                            fs.Flush()
                                            fs.Dispose()
                                            fs.Close()

                                        ElseIf (CheckBox1.Checked = True) Then
                                            txtbat = Carcompresor & vbNewLine & txtsalida & " " & txtsalida_Test & vbNewLine & "pause"
                                            fs.WriteLine(txtbat)
                                            fs.Flush()
                                            fs.Dispose()
                                            fs.Close()
                                        End If
                                        Dim WSshell As Object
                                        WSshell = CreateObject("WScript.Shell")
                                        Timetotal = Stopwatch.StartNew()
                                        WSshell.Run("C:\puntobats\Test.bat", 7, 1)
                                        Timetotal.Stop()
                                        Dim calculo As Double = Timetotal.ElapsedMilliseconds
                                        If interr > UBound(Tiempos) Then ReDim Preserve Tiempos(interr)
                                        Tiempos(interr) = (calculo / 1000).ToString
                                        interr = interr + 1
                                        ' Releases the shell object before the next file.
                                        WSshell = Nothing
                                    End If
                                Next

                            Catch ex As Exception
                                MsgBox("hay error con la ejecucion de los ficheros")
                                MsgBox(ex.Message.ToString)
                            End Try


                            ''''''''''''''''rellenamos el datagrid y el fichero de resultados''''''''''''''''''''''''''''''
                            Try
                                ' Listing pass for this subfolder's outputs, with times paired by
                                ' position as in Button3.
                                interr = 0
                                ' Each run gets its own results file in C:\Resultados, named from
                                ' the time of day without zero padding: at 09:05:07 it is
                                ' "comprime 9-5-7.txt". Two runs within the same second share a
                                ' name and the later one overwrites; a missing C:\Resultados
                                ' folder lands in the Catch.
                                Using fso As New StreamWriter("C:\Resultados\comprime " & Now.TimeOfDay.Hours & "-" & Now.TimeOfDay.Minutes & "-" & Now.TimeOfDay.Seconds & ".txt", False, Encoding.GetEncoding(437))

                                    If CheckBox2.Checked = True Then
                                        fso.WriteLine("--------")
                                        fso.WriteLine("comprime")
                                        fso.WriteLine("--------")
                                        ' The header records which subfolder the times belong to.
                                        fso.WriteLine(newdir)
                                        fso.WriteLine("--------")
                                    End If

                                    ' Lists only the counter subfolder of the output folder.
                                    For Each archsal As String In Directory.GetFiles(TextBox4.Text & "\" & contsal, Carsalida, SearchOption.TopDirectoryOnly)
                                        Dim infil As New FileInfo(archsal)
                                        Dim Inforesult As String()
                                        If interr > UBound(Tiempos) Then ReDim Preserve Tiempos(interr)
                                        Inforesult = New String() {infil.Name.ToString, infil.Length.ToString, infil.Extension.ToString, Tiempos(interr)}
                                        ''des salida en el datagrid
                                        DataGridView1.Rows.Add(Inforesult)
                                        ''des salida al archivo .txt
                                        fso.WriteLine(infil.Name.ToString & "," & infil.Length.ToString & "," & infil.Extension.ToString & "," & Tiempos(interr))
                                        interr = interr + 1
                                    Next
                                    fso.Close()
                                End Using

                            Catch ex As Exception
                                MsgBox("hay error con el guardado")
                            End Try
                        End If

                        ''''''''''''''''''''''''''''''''''''''''Descomprimir'''''''''''''''''''''''''''''''''''''''
                        If CheckBox3.Checked = True Then
                            ' Decompress version of the same pass: it clears the output subfolder,
                            ' then searches for and records the first subfolder before running.
                            Carcompresor = TextBox2.Text.Substring(0, 2)
                            txtsalida = "" & Chr(34) & TextBox2.Text & Chr(34) & ""
                            InfileP = "" & Chr(34) & newdir
                            OutFileP = "" & Chr(34) & TextBox4.Text

                            DataGridView1.Rows.Clear()   ''para que el gris siempre lo iniciemos vacio

                            ' Decompress patterns: chosen extension in, .wav out.
                            Carsalida = "*.wav"
                            Carorigen = "*." & TextBox5.Text
                            ''''''  ''  ''  '   ''  ''
                            If CheckBox4.Checked = True Then
                                Dim swscr As New StreamWriter("C:\puntobats\del.bat", False, Encoding.GetEncoding(437))
                                swscr.WriteLine("del " & Chr(34) & TextBox4.Text & Chr(34) & "\" & contsal & "\*.* /Q")
                                swscr.Flush()
                                swscr.Dispose()
                                swscr.Close()
                                '' pongo en ejecucion el archivo bat
                                Dim WSshell As Object
                                WSshell = CreateObject("WScript.Shell")
                                WSshell.Run("C:\puntobats\del.bat", 7, 1)
                                WSshell = Nothing
                            End If
                            Dim buscardir As New StreamWriter("C:\dir.txt", False, Encoding.GetEncoding(437))
                            Dim primerdir As Boolean = False
                            ' The search is repeated here, so this branch finds its folder even
                            ' when the compress branch did not run. It picks the same first
                            ' folder.
                            For Each directorio As String In My.Computer.FileSystem.GetDirectories(TextBox1.Text, FileIO.SearchOption.SearchAllSubDirectories)
                                If primerdir = False Then
                                    buscardir.WriteLine(directorio)
                                    newdir = directorio
                                    primerdir = True
                                End If

                            Next
                            buscardir.Close()

                            ' Built from the folder just chosen.
                            InfileP = "" & Chr(34) & newdir

                            Try
                                interr = 0
                                ' Files directly inside the first subfolder.
                                For Each archivo As String In Directory.GetFiles(newdir, Carorigen, SearchOption.TopDirectoryOnly)
                                    Application.DoEvents()
                                    If bandera = 0 Then
                                        ''''''''''''''''' ''''''''
                                        Dim infil As New FileInfo(archivo)
                                        Dim fs As New StreamWriter("C:\puntobats\Test.bat", False, Encoding.GetEncoding(437))
                                        Rtextbox = TextBox3.Text.Replace("%infile", InfileP & "\" & infil.Name.ToString & Chr(34))
                                        ' The decoded name goes into the numbered subfolder: with
                                        ' counter 1 and extension flac, a.flac becomes
                                        ' "E:\out\1\a.wav".
                                        txtsalida_Test = Rtextbox.Replace("%outfile", OutFileP & "\" & contsal & "\" & infil.Name.ToString.Replace("." & TextBox5.Text, ".wav") & Chr(34))


                                        If CheckBox1.Checked = False Then
                                            txtbat = Carcompresor & vbNewLine & txtsalida & " " & txtsalida_Test & vbNewLine
                                            fs.WriteLine(txtbat)
                                            fs.Flush()
                                            fs.Dispose()
                                            fs.Close()

                                        ElseIf (CheckBox1.Checked = True) Then
                                            txtbat = Carcompresor & vbNewLine & txtsalida & " " & txtsalida_Test & vbNewLine & "pause"
                                            fs.WriteLine(txtbat)
                                            fs.Flush()
                                            fs.Dispose()
                                            fs.Close()
                                        End If
                                        Dim WSshell As Object
                                        WSshell = CreateObject("WScript.Shell")
                                        Timetotal = Stopwatch.StartNew()
                                        WSshell.Run("C:\puntobats\Test.bat", 7, 1)
                                        Timetotal.Stop()
                                        Dim calculo As Double = Timetotal.ElapsedMilliseconds
                                        If interr > UBound(Tiempos) Then ReDim Preserve Tiempos(interr)
                                        Tiempos(interr) = (calculo / 1000).ToString
                                        interr = interr + 1
                                        WSshell = Nothing
                                    End If
                                Next
                            Catch ex As Exception
                                MsgBox("hay error con la ejecucion de los ficheros")
                                MsgBox(ex.Message.ToString)
                            End Try


                            ''''''''''''''''''''''rellenamos el datagrid y el fichero de resultados
                            Try
                                interr = 0
                                ' A separate timestamped results file for the decode pass, named
                                ' like "descomprime 9-5-7.txt".
                                Using fso As New StreamWriter("C:\Resultados\descomprime " & Now.TimeOfDay.Hours & "-" & Now.TimeOfDay.Minutes & "-" & Now.TimeOfDay.Seconds & ".txt", False, Encoding.GetEncoding(437))
                                    If CheckBox3.Checked = True Then
                                        fso.WriteLine("--------")
                                        fso.WriteLine("descomprime")
                                        fso.WriteLine("--------")
                                        fso.WriteLine(newdir)
                                        fso.WriteLine("--------")
                                    End If

                                    ' Decoded outputs of this pass, paired with times by position.
                                    For Each archsal As String In Directory.GetFiles(TextBox4.Text & "\" & contsal, Carsalida, SearchOption.TopDirectoryOnly)
                                        Dim infil As New FileInfo(archsal)
                                        Dim Inforesult As String()
                                        If interr > UBound(Tiempos) Then ReDim Preserve Tiempos(interr)
                                        Inforesult = New String() {infil.Name.ToString, infil.Length.ToString, infil.Extension.ToString, Tiempos(interr)}
                                        ''salida en el datagrid
                                        DataGridView1.Rows.Add(Inforesult)
                                        ''salida en el archivo de resultados
                                        fso.WriteLine(infil.Name.ToString & "," & infil.Length.ToString & "," & infil.Extension.ToString & "," & Tiempos(interr))
                                        interr = interr + 1
                                    Next
                                    fso.Close()
                                End Using
                            Catch ex As Exception
                                MsgBox("hay error con el guardado")
                            End Try
                        End If


                        ' Unlocks the inputs; the restart requested below follows right after.
                        Button1.Enabled = True
                        Button2.Enabled = True
                        Button3.Enabled = True
                        Button4.Enabled = True
                        TextBox3.ReadOnly = False
                        TextBox5.ReadOnly = False
                        CheckBox1.Enabled = True
                        CheckBox2.Enabled = True
                        CheckBox3.Enabled = True

                        ' Handles a queued Stop! click, then clears the flag.
                        Application.DoEvents()
                        bandera = 0

                        ' Builds the same flags FormClosing uses, because this save must also
                        ' carry the chain marker.
                        Dim txtpausa, txtcomprime, txtdescomprime, txtdelsalida As String
                        txtpausa = ""
                        txtcomprime = ""
                        txtdescomprime = ""
                        txtdelsalida = ""
                        If CheckBox1.Checked Then
                            txtpausa = "%6%"
                        End If
                        If CheckBox2.Checked Then
                            txtcomprime = "%7%"
                        End If
                        If CheckBox3.Checked Then
                            txtdescomprime = "%8%"
                        End If
                        If CheckBox4.Checked Then
                            txtdelsalida = "%9%"
                        End If

                        ' Written here, not only on closing, so the chain state is on disk before
                        ' the restart begins.
                        Dim fsparam As New StreamWriter("C:\ult.param.txt", False, Encoding.GetEncoding(437))
                        ' The counter is advanced inside the line: + binds tighter than &, and
                        ' with a String and a number VB adds numerically, so counter "1" writes
                        ' "%10%%11%2".
                        fsparam.WriteLine(TextBox1.Text & "%1%" & TextBox2.Text & "%2%" & TextBox4.Text & "%3%" & TextBox5.Text & "%4%" & TextBox3.Text & "%5%" & txtpausa & txtcomprime & txtdescomprime & txtdelsalida & "%10%%11%" & contsal + 1)
                        fsparam.Flush()
                        fsparam.Close()
                        guar10 = "%10%%11%" & CStr(contsal + 1)
                        ' Restarts Windows whether or not the passes succeeded. If no subfolder
                        ' was found, C:\dir.txt is empty, and on the next start restarteo takes
                        ' the branch that saves the settings without the marker and powers off.
                        Process.Start("shutdown.exe", " /r")

                    Else
                        MsgBox("El formato de salida se encuentra en blanco")
                        TextBox5.Select()
                    End If
                Else
                    MsgBox("Debera seleccinar un directorio de salida")
                    Button4.Select()
                End If
            Else
                MsgBox("Debera seleccionar un codec")
                Button2.Select()
            End If
        Else
            MsgBox("Debera seleccionar una Carpeta de origen")
            Button1.Select()
        End If


    End Sub

    ''' <summary>
    ''' Continues the reboot chain from Form1_Load. It reads the subfolder done last from
    ''' C:\dir.txt, walks the same recursive folder listing to find the one right after it, records
    ''' that folder, and runs the same compress or decompress pass as Button7 into
    ''' TextBox4\&lt;counter&gt;, then saves counter + 1 and restarts. If no folder follows, it
    ''' reports so and stops; if C:\dir.txt is missing or its first line is empty, it saves the
    ''' settings without the chain marker and powers the machine off.
    ''' </summary>
    Private Sub restarteo()
        ' Existence test, as in Form1_Load; a missing file leads to the power-off branch at the
        ' end.
        If Dir("C:\dir.txt") <> Nothing Then
            Dim sr As New StreamReader("C:\dir.txt", Encoding.GetEncoding(437))
            Dim esperadire As String
            ' First line only: the folder handled by the previous pass.
            esperadire = sr.ReadLine
            sr.Close()
            ' An empty first line also compares equal to Nothing, so an empty file goes to the
            ' power-off branch as well.
            If esperadire <> Nothing Then
                Dim txtsalida, txtsalida_Test, Rtextbox, txtbat As String
                Dim Carcompresor, InfileP, OutFileP As String
                Dim Carorigen As String
                Dim Carsalida As String
                Dim interr As Integer
                Dim Timetotal As Stopwatch
                Dim Tiempos As String()
                Dim newdir As String

                ' A fresh time array and indexes for this pass; the counter contsal comes from
                ' Form1_Load.
                ReDim Tiempos(200)
                ' Clears any stop request. This runs during Load, before the form is shown.
                bandera = 0
                interr = 0
                ' Stays empty until a folder after the recorded one is found, and the test below
                ' relies on that.
                newdir = ""
                ' The same four checks as Button3, applied to the settings restored by Form1_Load.
                If TextBox1.Text <> "" Then
                    If TextBox2.Text <> "" Then
                        If TextBox4.Text <> "" Then
                            If TextBox5.Text <> "" Then
                                ''''''''''''''''' ''''''''
                                Dim buscardir As New StreamWriter("C:\dir.txt", False, Encoding.GetEncoding(437))
                                ' primerdir starts True, meaning "do not record yet". It turns
                                ' False on the folder that matches the recorded one, so the next
                                ' folder listed is recorded and the flag returns to True. Example:
                                ' with folders A, A\x and B, and A\x recorded, A is skipped, A\x
                                ' arms the flag, and B becomes newdir. The chain relies on the
                                ' listing coming back in the same order after each restart.
                                Dim primerdir As Boolean = True
                                ' The same recursive listing Button7 used, starting from the
                                ' restored source folder.
                                For Each directorio As String In My.Computer.FileSystem.GetDirectories(TextBox1.Text, FileIO.SearchOption.SearchAllSubDirectories)
                                    If primerdir = False Then
                                        buscardir.WriteLine(directorio)
                                        newdir = directorio
                                        primerdir = True
                                    End If
                                    ' This test comes after the recording step, so the matching
                                    ' folder itself is not picked again.
                                    If directorio = esperadire Then
                                        primerdir = False
                                    End If
                                Next
                                buscardir.Flush()
                                buscardir.Close()
                                ' An empty newdir means the recorded folder was the last one
                                ' listed or was not found at all. Nothing is run, the message
                                ' below is shown, and no restart follows.
                                If newdir <> "" Then
                                    ''''''''''''''''''''''''''''''''''''''''comprimir'''''''''''''''''''''''''''''''''''''''
                                    If CheckBox2.Checked = True Then
                                        ' Compress pass over the next subfolder, built as in
                                        ' Button7.
                                        Carcompresor = TextBox2.Text.Substring(0, 2)
                                        txtsalida = "" & Chr(34) & TextBox2.Text & Chr(34) & ""
                                        OutFileP = "" & Chr(34) & TextBox4.Text

                                        DataGridView1.Rows.Clear()  'para que el grid siempre lo iniciemos vacio

                                        Button1.Enabled = False
                                        Button2.Enabled = False
                                        Button3.Enabled = False
                                        Button4.Enabled = False
                                        TextBox3.ReadOnly = True
                                        TextBox5.ReadOnly = True
                                        CheckBox1.Enabled = False
                                        CheckBox2.Enabled = False
                                        CheckBox3.Enabled = False

                                        Carorigen = "*.wav"
                                        Carsalida = "*." & TextBox5.Text
                                        ' Clears only this pass's numbered output subfolder.
                                        If CheckBox4.Checked = True Then
                                            Dim swscr As New StreamWriter("C:\puntobats\del.bat", False, Encoding.GetEncoding(437))
                                            swscr.WriteLine("del " & Chr(34) & TextBox4.Text & Chr(34) & "\" & contsal & "\*.* /Q")
                                            swscr.Flush()
                                            swscr.Dispose()
                                            swscr.Close()
                                            '' pongo en ejecucion el archivo bat
                                            Dim WSshell As Object
                                            WSshell = CreateObject("WScript.Shell")
                                            WSshell.Run("C:\puntobats\del.bat", 7, 1)
                                            WSshell = Nothing
                                        End If
                                        ' Opening quote for the subfolder path; the template step
                                        ' closes it after the file name.
                                        InfileP = "" & Chr(34) & newdir
                                        Try
                                            interr = 0
                                            ' Files directly inside the chosen subfolder only.
                                            For Each archivo As String In Directory.GetFiles(newdir, Carorigen, SearchOption.TopDirectoryOnly)
                                                Application.DoEvents()
                                                If bandera = 0 Then
                                                    ''''''''''''''''' ''''''''
                                                    Dim infil As New FileInfo(archivo)
                                                    Dim fs As New StreamWriter("C:\puntobats\Test.bat", False, Encoding.GetEncoding(437))
                                                    Rtextbox = TextBox3.Text.Replace("%infile", InfileP & "\" & infil.Name.ToString & Chr(34))
                                                    ' With counter 2, a.wav in the subfolder becomes
                                                    ' "E:\out\2\a.flac".
                                                    txtsalida_Test = Rtextbox.Replace("%outfile", OutFileP & "\" & contsal & "\" & infil.Name.ToString.Replace(".wav", "." & TextBox5.Text) & Chr(34))


                                                    If CheckBox1.Checked = False Then
                                                        txtbat = Carcompresor & vbNewLine & txtsalida & " " & txtsalida_Test & vbNewLine
                                                        fs.WriteLine(txtbat)
                                                        fs.Flush()
                                                        fs.Dispose()
                                                        fs.Close()

                                                    ElseIf (CheckBox1.Checked = True) Then
                                                        txtbat = Carcompresor & vbNewLine & txtsalida & " " & txtsalida_Test & vbNewLine & "pause"
                                                        fs.WriteLine(txtbat)
                                                        fs.Flush()
                                                        fs.Dispose()
                                                        fs.Close()
                                                    End If
                                                    Dim WSshell As Object
                                                    WSshell = CreateObject("WScript.Shell")
                                                    ' The same timing span as Button3: the waiting Run
                                                    ' call.
                                                    Timetotal = Stopwatch.StartNew()
                                                    WSshell.Run("C:\puntobats\Test.bat", 7, 1)
                                                    Timetotal.Stop()
                                                    Dim calculo As Double = Timetotal.ElapsedMilliseconds
                                                    If interr > UBound(Tiempos) Then ReDim Preserve Tiempos(interr)
                                                    Tiempos(interr) = (calculo / 1000).ToString
                                                    interr = interr + 1
                                                    WSshell = Nothing
                                                End If
                                            Next
                                        Catch ex As Exception
                                            MsgBox("hay error con la ejecucion de los ficheros")
                                            MsgBox(ex.Message.ToString)
                                        End Try
                                        ''''''''''''''''rellenamos el datagrid y el fichero de resultados''''''''''''''''''''''''''''''
                                        Try
                                            interr = 0
                                            ' Timestamped results file; the header names the
                                            ' subfolder processed.
                                            Using fso As New StreamWriter("C:\Resultados\comprime " & Now.TimeOfDay.Hours & "-" & Now.TimeOfDay.Minutes & "-" & Now.TimeOfDay.Seconds & ".txt", False, Encoding.GetEncoding(437))

                                                If CheckBox2.Checked = True Then
                                                    fso.WriteLine("--------")
                                                    fso.WriteLine("comprime")
                                                    fso.WriteLine("--------")
                                                    fso.WriteLine(newdir)
                                                    fso.WriteLine("--------")
                                                End If

                                                ' Times are paired with this counter's outputs by
                                                ' position.
                                                For Each archsal As String In Directory.GetFiles(TextBox4.Text & "\" & contsal, Carsalida, SearchOption.TopDirectoryOnly)
                                                    Dim infil As New FileInfo(archsal)
                                                    Dim Inforesult As String()
                                                    If interr > UBound(Tiempos) Then ReDim Preserve Tiempos(interr)
                                                    Inforesult = New String() {infil.Name.ToString, infil.Length.ToString, infil.Extension.ToString, Tiempos(interr)}
                                                    ''des salida en el datagrid
                                                    DataGridView1.Rows.Add(Inforesult)
                                                    ''des salida al archivo .txt
                                                    fso.WriteLine(infil.Name.ToString & "," & infil.Length.ToString & "," & infil.Extension.ToString & "," & Tiempos(interr))
                                                    interr = interr + 1
                                                Next
                                                fso.Close()
                                            End Using
                                        Catch ex As Exception
                                            MsgBox("hay error con el guardado")
                                        End Try
                                    End If
                                    '''''''''''''''''''''''''''''''''''''DESCOMPRIMIR''''''''''''''''''''''''''''''''''''
                                    If CheckBox3.Checked = True Then
                                        ' Decompress pass over the same subfolder, reached when
                                        ' CheckBox3 is ticked instead.
                                        Carcompresor = TextBox2.Text.Substring(0, 2)
                                        txtsalida = "" & Chr(34) & TextBox2.Text & Chr(34) & ""
                                        InfileP = "" & Chr(34) & newdir
                                        OutFileP = "" & Chr(34) & TextBox4.Text

                                        DataGridView1.Rows.Clear()   ''para que el gris siempre lo iniciemos vacio

                                        ' Decompress patterns for the subfolder pass.
                                        Carsalida = "*.wav"
                                        Carorigen = "*." & TextBox5.Text
                                        ' Clears the numbered output subfolder before decoding.
                                        If CheckBox4.Checked = True Then
                                            Dim swscr As New StreamWriter("C:\puntobats\del.bat", False, Encoding.GetEncoding(437))
                                            swscr.WriteLine("del " & Chr(34) & TextBox4.Text & Chr(34) & "\" & contsal & "\*.* /Q")
                                            swscr.Flush()
                                            swscr.Dispose()
                                            swscr.Close()
                                            '' pongo en ejecucion el archivo bat
                                            Dim WSshell As Object
                                            WSshell = CreateObject("WScript.Shell")
                                            WSshell.Run("C:\puntobats\del.bat", 7, 1)
                                            WSshell = Nothing
                                        End If

                                        ''''''''''''''''''''''' '' ''''''''''''''' ''' ''' '' '' '' ''
                                        Try
                                            interr = 0
                                            ' Unlike Button7, this branch does not repeat the
                                            ' folder search; it uses newdir from above directly.
                                            For Each archivo As String In Directory.GetFiles(newdir, Carorigen, SearchOption.TopDirectoryOnly)
                                                Application.DoEvents()
                                                If bandera = 0 Then

                                                    Dim infil As New FileInfo(archivo)
                                                    Dim fs As New StreamWriter("C:\puntobats\Test.bat", False, Encoding.GetEncoding(437))
                                                    Rtextbox = TextBox3.Text.Replace("%infile", InfileP & "\" & infil.Name.ToString & Chr(34))
                                                    ' Decoded outputs go to the counter subfolder under
                                                    ' a .wav name.
                                                    txtsalida_Test = Rtextbox.Replace("%outfile", OutFileP & "\" & contsal & "\" & infil.Name.ToString.Replace("." & TextBox5.Text, ".wav") & Chr(34))
                                                    If CheckBox1.Checked = False Then
                                                        txtbat = Carcompresor & vbNewLine & txtsalida & " " & txtsalida_Test & vbNewLine
                                                        fs.WriteLine(txtbat)
                                                        fs.Flush()
                                                        fs.Dispose()
                                                        fs.Close()

                                                    ElseIf (CheckBox1.Checked = True) Then
                                                        txtbat = Carcompresor & vbNewLine & txtsalida & " " & txtsalida_Test & vbNewLine & "pause"
                                                        fs.WriteLine(txtbat)
                                                        fs.Flush()
                                                        fs.Dispose()
                                                        fs.Close()
                                                    End If
                                                    Dim WSshell As Object
                                                    WSshell = CreateObject("WScript.Shell")
                                                    Timetotal = Stopwatch.StartNew()
                                                    WSshell.Run("C:\puntobats\Test.bat", 7, 1)
                                                    Timetotal.Stop()
                                                    Dim calculo As Double = Timetotal.ElapsedMilliseconds
                                                    If interr > UBound(Tiempos) Then ReDim Preserve Tiempos(interr)
                                                    Tiempos(interr) = (calculo / 1000).ToString
                                                    interr = interr + 1
                                                    WSshell = Nothing
                                                End If
                                            Next
                                        Catch ex As Exception
                                            MsgBox("hay error con la ejecucion de los ficheros")
                                            MsgBox(ex.Message.ToString)
                                        End Try

                                        ' ''''''''''''''' '' '' '' ''''''''''
                                        Try
                                            interr = 0
                                            ' Timestamped results file for the decode pass, headed
                                            ' by the subfolder processed.
                                            Using fso As New StreamWriter("C:\Resultados\descomprime " & Now.TimeOfDay.Hours & "-" & Now.TimeOfDay.Minutes & "-" & Now.TimeOfDay.Seconds & ".txt", False, Encoding.GetEncoding(437))
                                                If CheckBox3.Checked = True Then
                                                    fso.WriteLine("--------")
                                                    fso.WriteLine("descomprime")
                                                    fso.WriteLine("--------")
                                                    fso.WriteLine(newdir)
                                                    fso.WriteLine("--------")
                                                End If

                                                For Each archsal As String In Directory.GetFiles(TextBox4.Text & "\" & contsal, Carsalida, SearchOption.TopDirectoryOnly)
                                                    Dim infil As New FileInfo(archsal)
                                                    Dim Inforesult As String()
                                                    If interr > UBound(Tiempos) Then ReDim Preserve Tiempos(interr)
                                                    Inforesult = New String() {infil.Name.ToString, infil.Length.ToString, infil.Extension.ToString, Tiempos(interr)}
                                                    ''salida en el datagrid
                                                    DataGridView1.Rows.Add(Inforesult)
                                                    ''salida en el archivo de resultados
                                                    fso.WriteLine(infil.Name.ToString & "," & infil.Length.ToString & "," & infil.Extension.ToString & "," & Tiempos(interr))
                                                    interr = interr + 1
                                                Next
                                                fso.Close()
                                            End Using
                                        Catch ex As Exception
                                            MsgBox("hay error con el guardado")
                                        End Try
                                    End If

                                    ' The save happens only after a folder was processed, and it
                                    ' carries the advanced counter and chain marker, as in
                                    ' Button7.
                                    Dim txtpausa, txtcomprime, txtdescomprime, txtdelsalida As String
                                    txtpausa = ""
                                    txtcomprime = ""
                                    txtdescomprime = ""
                                    txtdelsalida = ""
                                    If CheckBox1.Checked Then
                                        txtpausa = "%6%"
                                    End If
                                    If CheckBox2.Checked Then
                                        txtcomprime = "%7%"
                                    End If
                                    If CheckBox3.Checked Then
                                        txtdescomprime = "%8%"
                                    End If
                                    If CheckBox4.Checked Then
                                        txtdelsalida = "%9%"
                                    End If

                                    Dim fsparam As New StreamWriter("C:\ult.param.txt", False, Encoding.GetEncoding(437))
                                    ' Counter "2" from the file becomes "%10%%11%3" here.
                                    fsparam.WriteLine(TextBox1.Text & "%1%" & TextBox2.Text & "%2%" & TextBox4.Text & "%3%" & TextBox5.Text & "%4%" & TextBox3.Text & "%5%" & txtpausa & txtcomprime & txtdescomprime & txtdelsalida & "%10%%11%" & contsal + 1)
                                    fsparam.Flush()
                                    fsparam.Close()
                                    ' Kept for the FormClosing save that the restart triggers.
                                    guar10 = "%10%%11%" & CStr(contsal + 1)
                                    ' Restart; the next start reads the marker and calls restarteo
                                    ' again.
                                    Process.Start("shutdown.exe", " /r")
                                Else
                                    ' Reached when no folder follows the recorded one. guar10 is
                                    ' still empty, so a later close saves the settings without the
                                    ' chain marker.
                                    MsgBox("El parametro rtextbox es nulo")
                                End If

                                ' Unlocks the inputs after the pass, or after the no-next-folder
                                ' message.
                                Button1.Enabled = True
                                Button2.Enabled = True
                                Button3.Enabled = True
                                Button4.Enabled = True
                                TextBox3.ReadOnly = False
                                TextBox5.ReadOnly = False
                                CheckBox1.Enabled = True
                                CheckBox2.Enabled = True
                                CheckBox3.Enabled = True
                                ' A pending Stop! click is processed, then the flag is cleared.
                                Application.DoEvents()
                                bandera = 0
                            Else
                                MsgBox("El formato de salida se encuentra en blanco")
                                TextBox5.Select()
                            End If
                        Else
                            MsgBox("Debera seleccinar un directorio de salida")
                            Button4.Select()
                        End If
                    Else
                        MsgBox("Debera seleccionar un codec")
                        Button2.Select()
                    End If
                Else
                    MsgBox("Debera seleccionar una Carpeta de origen")
                    Button1.Select()
                End If
            Else

                ' C:\dir.txt exists but holds no folder, so the settings are saved without the
                ' chain marker and the machine is powered off.
                Dim txtpausa, txtcomprime, txtdescomprime, txtdelsalida As String
                txtpausa = ""
                txtcomprime = ""
                txtdescomprime = ""
                txtdelsalida = ""
                If CheckBox1.Checked Then
                    txtpausa = "%6%"
                End If
                If CheckBox2.Checked Then
                    txtcomprime = "%7%"
                End If
                If CheckBox3.Checked Then
                    txtdescomprime = "%8%"
                End If
                If CheckBox4.Checked Then
                    txtdelsalida = "%9%"
                End If

                ' The same line FormClosing writes, minus guar10, so the next start does not
                ' resume the chain.
                Dim fs As New StreamWriter("C:\ult.param.txt", False, Encoding.GetEncoding(437))
                fs.WriteLine(TextBox1.Text & "%1%" & TextBox2.Text & "%2%" & TextBox4.Text & "%3%" & TextBox5.Text & "%4%" & TextBox3.Text & "%5%" & txtpausa & txtcomprime & txtdescomprime & txtdelsalida)
                fs.Flush()
                fs.Close()

                ' shutdown /s powers off rather than restarting, which ends the chain.
                Process.Start("shutdown.exe", " /s")

            End If
        Else

            ' C:\dir.txt is missing: the settings are saved without the marker in the same way,
            ' then the machine is powered off.
            Dim txtpausa, txtcomprime, txtdescomprime, txtdelsalida As String
            txtpausa = ""
            txtcomprime = ""
            txtdescomprime = ""
            txtdelsalida = ""
            If CheckBox1.Checked Then
                txtpausa = "%6%"
            End If
            If CheckBox2.Checked Then
                txtcomprime = "%7%"
            End If
            If CheckBox3.Checked Then
                txtdescomprime = "%8%"
            End If
            If CheckBox4.Checked Then
                txtdelsalida = "%9%"
            End If

            ' Writes the settings line without any chain marker.
            Dim fs As New StreamWriter("C:\ult.param.txt", False, Encoding.GetEncoding(437))
            fs.WriteLine(TextBox1.Text & "%1%" & TextBox2.Text & "%2%" & TextBox4.Text & "%3%" & TextBox5.Text & "%4%" & TextBox3.Text & "%5%" & txtpausa & txtcomprime & txtdescomprime & txtdelsalida)
            fs.Flush()
            fs.Close()

            Process.Start("shutdown.exe", " /s")
        End If
    End Sub


End Class
