' Stands in for the product's informer program: records each message code it is sent, one line (time, code) per code, in a log file.
Imports System.IO

Module modInformer

    ' The log is the file named by the environment variable TIT_INFORMER_LOG, or
    ' TeamIssueTrackerInformer.log beside this program (its path may be written with backslashes).
    Sub Main(ByVal aryArgs() As String)
        Dim strLogFile As String = Environment.GetEnvironmentVariable("TIT_INFORMER_LOG")

        If strLogFile = "" Then strLogFile = Path.Combine(Path.GetDirectoryName(Replace(Reflection.Assembly.GetEntryAssembly().Location, "\", Path.DirectorySeparatorChar)), "TeamIssueTrackerInformer.log")

        For Each strCode As String In aryArgs
            File.AppendAllText(strLogFile, Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & strCode & Environment.NewLine)
        Next
    End Sub

End Module
