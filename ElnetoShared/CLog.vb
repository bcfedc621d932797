Imports System.IO

''' <summary>
''' Writes each message as one line of the log file ElnetoLog.txt in the application data folder
''' (CYSUtil.YSUtil_GetAppDataFolder): time, program, function, INFO or ERROR, and the message
''' with its line breaks folded to " | ".
''' </summary>
Public Class CLog
    Public Sub SaveMessage(ByVal appName As String, ByVal functionName As String, ByVal msg As String, ByVal isError As Boolean)
        Dim logFolder As String = CYSUtil.YSUtil_GetAppDataFolder(False)
        Directory.CreateDirectory(logFolder)
        Dim line As String = Format(Now, "yyyy-MM-dd HH:mm:ss") & vbTab & appName & vbTab & functionName & vbTab &
            If(isError, "ERROR", "INFO") & vbTab & Replace(Replace(msg & "", vbCrLf, " | "), vbLf, " | ")
        SyncLock GetType(CLog)
            File.AppendAllText(logFolder & "ElnetoLog.txt", line & Environment.NewLine)
        End SyncLock
    End Sub
End Class
