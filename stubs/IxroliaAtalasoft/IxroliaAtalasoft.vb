Imports System.IO

' Stand-in for the in-house PDF-to-TIFF wrapper over the imaging SDK (IxroliaAtalasoft.IxroliaAtalasoft),
' which no registry serves: ConvertPdfToTiff as the files call it. Ghostscript (the Debian package ghostscript,
' program gs) does the work: every page at 300 dpi, black and white, CCITT group 4, in one multi-page TIFF.
Namespace IxroliaAtalasoft

    ''' <summary>
    ''' Converts a PDF file into a multi-page TIFF.
    ''' </summary>
    Public Class IxroliaAtalasoft

        Private Const _ghostscript As String = "gs"
        Private Const _timeoutMilliseconds As Integer = 300000

        ''' <summary>
        ''' Writes every page of the PDF to the TIFF file (replacing it); a failed conversion throws.
        ''' </summary>
        Public Sub ConvertPdfToTiff(sourceFilePath As String, outputFilePath As String)
            If Not File.Exists(sourceFilePath) Then Throw New FileNotFoundException("The PDF file was not found.", sourceFilePath)
            Dim startInfo As New ProcessStartInfo(_ghostscript) With {
                .Arguments = $"-q -dNOPAUSE -dBATCH -dSAFER -sDEVICE=tiffg4 -r300 ""-sOutputFile={outputFilePath}"" ""{sourceFilePath}""",
                .UseShellExecute = False,
                .RedirectStandardOutput = True,
                .RedirectStandardError = True,
                .CreateNoWindow = True
            }
            Dim process As Process
            Try
                process = Diagnostics.Process.Start(startInfo)
            Catch ex As ComponentModel.Win32Exception
                Throw New InvalidOperationException("Ghostscript (gs) is needed to convert PDF files.", ex)
            End Try
            Using process
                Dim errors As Task(Of String) = process.StandardError.ReadToEndAsync()
                process.StandardOutput.ReadToEnd()
                If Not process.WaitForExit(_timeoutMilliseconds) Then
                    process.Kill()
                    Throw New TimeoutException("The PDF conversion did not finish.")
                End If
                If process.ExitCode <> 0 OrElse Not File.Exists(outputFilePath) Then
                    Throw New InvalidOperationException($"The PDF conversion failed: {errors.Result.Trim()}")
                End If
            End Using
        End Sub

    End Class

End Namespace
