' Stand-in for the Windows Script Host's WScript.Shell object, which is not on this machine.
' CreateObject("WScript.Shell") finds this class by its ProgId. Run carries out a batch file as cmd
' would, for the lines that Form1 writes: the drive line, the codec line, del, pause and empty lines.
<System.Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WshShell

    Public Sub Run(ByVal command As String, ByVal windowStyle As Integer, ByVal waitOnReturn As Boolean)
        Dim batch As New System.Threading.Thread(Sub() RunBatch(command))
        batch.Start()
        If waitOnReturn Then batch.Join()
    End Sub

    Private Sub RunBatch(ByVal command As String)
        For Each line As String In System.IO.File.ReadAllLines(command, System.Text.Encoding.GetEncoding(437))
            line = line.Trim()
            If line = "" OrElse line.Length = 2 Then
                ' An empty line, or the drive line ("C:"), which does not stop the batch.
            ElseIf line.ToLower() = "pause" Then
                Console.Write("Presione una tecla para continuar . . . ")
                Console.ReadLine()
            ElseIf line.ToLower().StartsWith("del ") Then
                ' del "<folder>"\*.* /Q deletes the files in that folder.
                Dim pattern As String = line.Substring(4).Replace(" /Q", "").Replace(Chr(34), "").Replace("\", "/")
                Dim folder As String = System.IO.Path.GetDirectoryName(pattern)
                If System.IO.Directory.Exists(folder) Then
                    For Each file As String In System.IO.Directory.GetFiles(folder, System.IO.Path.GetFileName(pattern))
                        System.IO.File.Delete(file)
                    Next
                End If
            Else
                ' The codec line. Form1 joins folder and file name with a backslash.
                Dim info As New System.Diagnostics.ProcessStartInfo("/bin/sh")
                info.UseShellExecute = False
                info.Arguments = "-c '" & line.Replace("\", "/").Replace("'", "'\''") & "'"
                System.Diagnostics.Process.Start(info).WaitForExit()
            End If
        Next
    End Sub
End Class
