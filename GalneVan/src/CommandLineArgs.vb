' Parses the process's command-line arguments once, at construction, into read-only settings for
' the app profile and three log levels. Tokens are read in order from a queue, and each recognised
' switch consumes the token after it as its value. Any error stops parsing by throwing
' CommandLineArgException.
Imports Valtatia.Logging

Public Class CommandLineArgs
   Public Class CommandLineArgException : Inherits Exception
      Public Sub New(message As String)
         MyBase.New(message)
      End Sub
   End Class

   ''' <summary>
   ''' AppProfile starts as Live. The log levels start at their enum's default value until a switch
   ''' sets them.
   ''' </summary>
   Public ReadOnly Property AppProfile As AppProfile = AppProfile.Live
   Public ReadOnly Property LogLevel As LogLevel
   Public ReadOnly Property ConsoleLogLevel As LogLevel
   Public ReadOnly Property DatabaseLogLevel As LogLevel

   ''' <summary>
   ''' These flags let callers tell an explicit switch from a default. If a switch is repeated, the
   ''' last value wins.
   ''' </summary>
   Public ReadOnly Property AppProfile_Specified As Boolean
   Public ReadOnly Property LogLevel_Specified As Boolean
   Public ReadOnly Property ConsoleLogLevel_Specified As Boolean
   Public ReadOnly Property DatabaseLogLevel_Specified As Boolean

   Public Sub New()
      Dim args = System.Environment.GetCommandLineArgs()

      Dim argsQueue = New Queue(Of String)()
      ' Starts at 1 because element 0 of GetCommandLineArgs is the program name.
      For i As Integer = 1 To args.Length - 1
         argsQueue.Enqueue(args(i))
      Next

      While argsQueue.Count > 0
         Dim arg = argsQueue.Dequeue()
         ' Matching ignores case and accepts either prefix, so "-LogLevel" and "/loglevel" both
         ' match. The value itself goes to Enum.TryParse, whose overload here is case-sensitive.
         Select Case arg.ToLower()
            Case "/appprofile", "-appprofile"
               ' A switch given as the last token has no value after it, so this throws instead of
               ' dequeuing from an empty queue.
               If argsQueue.Count = 0 Then Throw New CommandLineArgException("App profile not specified")
               Dim profileStr As String = argsQueue.Dequeue()
               If Not [Enum].TryParse(profileStr, _AppProfile) Then Throw New CommandLineArgException("Invalid app profile specified")
               _AppProfile_Specified = True

            Case "/loglevel", "-loglevel"
               If argsQueue.Count = 0 Then Throw New CommandLineArgException("Log level not specified")
               Dim logLevelStr As String = argsQueue.Dequeue()
               If Not [Enum].TryParse(logLevelStr, _LogLevel) Then Throw New CommandLineArgException("Invalid log level specified")
               _LogLevel_Specified = True

            Case "/consoleloglevel", "-consoleloglevel"
               If argsQueue.Count = 0 Then Throw New CommandLineArgException("Console log level not specified")
               Dim consoleLogLevelStr As String = argsQueue.Dequeue()
               If Not [Enum].TryParse(consoleLogLevelStr, _ConsoleLogLevel) Then Throw New CommandLineArgException("Invalid log level specified")
               _ConsoleLogLevel_Specified = True

            Case "/databaseloglevel", "-databaseloglevel"
               If argsQueue.Count = 0 Then Throw New CommandLineArgException("Database log level not specified")
               Dim databaseLogLevelStr As String = argsQueue.Dequeue()
               If Not [Enum].TryParse(databaseLogLevelStr, _DatabaseLogLevel) Then Throw New CommandLineArgException("Invalid log level specified")
               _DatabaseLogLevel_Specified = True

            Case Else
               ' A stray value or unknown switch throws at once, so no later token is read.
               Throw New CommandLineArgException("Unknown command line argument: " & arg)
         End Select
      End While
   End Sub
End Class
