Imports P2A2021
Namespace Global.A
''' <summary>
''' Holds the file name and head, and tags each entry with the calling method's name.
''' </summary>
Friend NotInheritable Class AppLogger

    ''' <summary>
    ''' Giver niveauer for loggning af bestemte hændelser (se også logger)
    ''' </summary>
    Public Enum LogLevel
        ''' <summary>
        ''' Info generel tilstand for program-operationer
        ''' </summary>
        Info = 1
        ''' <summary>
        ''' Advarsel Noget er fanget, men programmet lukkes ikke ned.
        ''' </summary>
        Warning = 2
        ''' <summary>
        ''' Debug generelle diagnostiske operationer
        ''' </summary>
        Debug = 3
        ''' <summary>
        ''' Fejl en handling i programmet mislykkedes.
        ''' </summary>
        [Error] = 4
    End Enum

    Private m_LogFileName As String
    Public Property LogFileName() As String
        Get
            Return m_LogFileName
        End Get
        Set(ByVal value As String)
            m_LogFileName = value
        End Set
    End Property
    Private m_LogHead As String
    Public Property LogHead() As String
        Get
            Return m_LogHead
        End Get
        Set(ByVal value As String)
            m_LogHead = value
        End Set
    End Property


    Private frameIndex As Integer = 1
    '############## Start Logger funktioner
    Public Sub New(ByVal logFile As String, ByVal head As String)

        ' Nothing or empty falls back to "Error_Log" and "info".
        LogFileName = If((Not String.IsNullOrEmpty(logFile)), logFile, "Error_Log")
        LogHead = If(String.IsNullOrEmpty(head), "info", head)
        ' Frame 1 here is the constructor, so this entry is tagged ".ctor".
        Log(LogLevel.Info, "Klasse logger startet")
    End Sub
    Public Sub Log(ByVal level As LogLevel, ByVal message As [String])
        ' frameIndex selects which stack frame's method name is logged: 0 is this Log, 1 its
        ' caller. It is reset to 1 after each write.
        Logger.Log(New StackTrace().GetFrame(frameIndex).GetMethod().Name, level, message, LogFileName, LogHead)
        frameIndex = 1
    End Sub

    ''' <summary>
    ''' Skriv logning. Se også Enum LOGGER
    ''' </summary>
    ''' <param name="message">Den specifikke tekst, der skal logges.</param>
    Public Sub LogInfo(ByVal message As String)
        ' Skips one more frame so the entry names the wrapper's caller, not LogInfo.
        frameIndex += 1
        Log(LogLevel.Info, message)
    End Sub

    Public Sub LogDebug(ByVal message As String)
        frameIndex += 1
        Log(LogLevel.Debug, message)
    End Sub

    Public Sub Log(ByVal ex As [Exception])
        frameIndex += 1
        ' Only Message and Source are written; the stack trace is not.
        Log(LogLevel.Error, String.Format("ERROR: {0} / {1}", ex.Message, ex.Source))
    End Sub

End Class
End Namespace
