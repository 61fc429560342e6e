' Static helpers that append diagnostic text to log files and write entries to the Windows event
' log, swallowing every failure so logging never raises to the caller. The file writers create the
' file on first use and append a fixed-format record on each call; the event-log overloads chain
' down to one method that registers the source when needed and reports success as a Boolean.
Imports System.IO
Imports Microsoft.Win32

<CLSCompliant(True)> Public NotInheritable Class Logger

  ''' <summary>
  ''' Private so the class cannot be instantiated; every member is Shared.
  ''' </summary>
  Private Sub New ()

  End Sub

  ''' <summary>
  ''' Each record lists source, failing method, message, stack trace and an invariant-culture
  ''' timestamp, then a separator and a blank line. An exception without a TargetSite throws while
  ''' the second line is being built; the writer is still disposed, so only the first line reaches
  ''' the file.
  ''' </summary>
  Public Shared Sub WriteToErrorLog(ByVal exception As System.Exception, ByVal logFilePath As String)

    Try

      'create the file if it does not exist

      If (Not File.Exists(logFilePath)) Then

        Dim logFileStreamObject As FileStream = New FileStream(logFilePath, FileMode.CreateNew, FileAccess.Write)

        logFileStreamObject.Close()

      End If

      Using stream As FileStream = New FileStream(logFilePath, FileMode.Append, FileAccess.Write)

        Using streamWriter As StreamWriter = New StreamWriter(stream)

          streamWriter.Write(String.Format(System.Globalization.CultureInfo.InvariantCulture, "ApplicationName:{0}{1}", New Object(1) {exception.Source, Environment.NewLine}))
          streamWriter.Write(String.Format(System.Globalization.CultureInfo.InvariantCulture, "MethodName:{0}{1}", New Object(1) {exception.TargetSite.Name, Environment.NewLine}))
          streamWriter.Write(String.Format(System.Globalization.CultureInfo.InvariantCulture, "Message: {0}{1}", New Object(1) {exception.Message, Environment.NewLine}))
          streamWriter.Write(String.Format(System.Globalization.CultureInfo.InvariantCulture, "StrackTrace: {0}{1}", New Object(1) {exception.StackTrace, Environment.NewLine}))
          streamWriter.Write(String.Format(System.Globalization.CultureInfo.InvariantCulture, "Date/Time: {0}{1}", New Object(1) {DateTime.Now.ToString(System.Globalization.CultureInfo.InvariantCulture), Environment.NewLine}))
          streamWriter.Write("==================================================================================" + Environment.NewLine)
          streamWriter.Write(Environment.NewLine)

        End Using

      End Using

    Catch ex As Exception

    End Try

  End Sub

  Public Shared Function WriteToEventLog(ByVal entry As String) As Boolean

    ' The shorter overloads pass an informational entry, an empty log name and the product's name
    ' down to the full overload.
    Return Logger.WriteToEventLog(entry, System.Diagnostics.EventLogEntryType.Information)

  End Function

  Public Shared Function WriteToEventLog(ByVal entry As String, ByVal eventType As System.Diagnostics.EventLogEntryType) As Boolean

    Return Logger.WriteToEventLog(entry, "", eventType)

  End Function

  Public Shared Function WriteToEventLog(ByVal entry As String, ByVal logName As String, ByVal eventType As System.Diagnostics.EventLogEntryType) As Boolean

    Return Logger.WriteToEventLog(entry, AppNameString, logName, eventType)

  End Function

  ''' <summary>
  ''' Returns True only after the entry is written; if registering the source or writing fails,
  ''' False is returned with no other sign.
  ''' </summary>
  Public Shared Function WriteToEventLog(ByVal entry As String, ByVal applicationName As String, ByVal logName As String, ByVal eventType As System.Diagnostics.EventLogEntryType) As Boolean

    Dim EventLogSession As System.Diagnostics.EventLog = Nothing

    Dim Status As Boolean = False

    Try

      EventLogSession = New System.Diagnostics.EventLog

      ' The source is registered against logName only when it does not exist yet, so a later call
      ' with another log name still writes under the first registration.
      If System.Diagnostics.EventLog.SourceExists(applicationName) = False Then

        System.Diagnostics.EventLog.CreateEventSource(applicationName, logName)

      End If

      EventLogSession.Source = applicationName

      EventLogSession.WriteEntry(entry, eventType)

      Status = True

    Catch

    Finally

      EventLogSession = Nothing

    End Try

    Return Status

  End Function

  ''' <summary>
  ''' Writes one line per call holding name, time and message. Passing endLog as True adds the
  ''' separator and a blank line, so two calls with False followed by one with True form a single
  ''' three-line block in the file.
  ''' </summary>
  Public Shared Sub WriteMetricsParseLog(ByVal logFilePath As String, ByVal applicationName As String, ByVal logContents As String, Optional ByVal endLog As Boolean = False)

    Try

      'create the file if it does not exist

      If (Not File.Exists(logFilePath)) Then

        Dim logFileStreamObject As FileStream = New FileStream(logFilePath, FileMode.CreateNew, FileAccess.Write)

        logFileStreamObject.Close()

      End If

      Using stream As FileStream = New FileStream(logFilePath, FileMode.Append, FileAccess.Write)

        Using streamWriter As StreamWriter = New StreamWriter(stream)

          streamWriter.Write(String.Format(System.Globalization.CultureInfo.InvariantCulture, "ApplicationName:{0} ", New Object(0) {applicationName}))
          streamWriter.Write(String.Format(System.Globalization.CultureInfo.InvariantCulture, "Date/Time: {0} ", New Object(0) {DateTime.Now.ToString(System.Globalization.CultureInfo.InvariantCulture)}))
          streamWriter.Write(String.Format(System.Globalization.CultureInfo.InvariantCulture, "Message: {0}{1}", New Object(1) {logContents, Environment.NewLine}))

          If (endLog) Then

            streamWriter.Write("==================================================================================" + Environment.NewLine)
            streamWriter.Write(Environment.NewLine)

          End If

        End Using

      End Using

    Catch ex As Exception

    End Try

  End Sub

End Class
