' Stands in for the product's informer program: records each message code it is sent, one line (time, code) per code, in a log file.
Imports System.IO

Module modInformer

    ' The log is the file named by the environment variable TIT_INFORMER_LOG, or
    ' TeamIssueTrackerInformer.log beside this program (its path may be written with backslashes).
    Sub Main(ByVal aryArgs() As String)
        Dim strLogFile As String = Environment.GetEnvironmentVariable("TIT_INFORMER_LOG")

        If strLogFile = "" Then strLogFile = Path.Combine(Path.GetDirectoryName(Replace(Reflection.Assembly.GetEntryAssembly().Location, "\", Path.DirectorySeparatorChar)), "TeamIssueTrackerInformer.log")

        ' Several informers start at once when saves follow each other, so each appends under a lock on the log
        Using objLog As New FileStream(strLogFile, FileMode.OpenOrCreate, FileAccess.Write, FileShare.ReadWrite)
            Do
                Try
                    objLog.Lock(0, 1)
                    Exit Do
                Catch ex As IOException
                    Threading.Thread.Sleep(20)
                End Try
            Loop
            objLog.Seek(0, SeekOrigin.End)
            For Each strCode As String In aryArgs
                Dim bytLine() As Byte = Text.Encoding.UTF8.GetBytes(Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & strCode & Environment.NewLine)
                objLog.Write(bytLine, 0, bytLine.Length)
            Next
        End Using
    End Sub

End Module
