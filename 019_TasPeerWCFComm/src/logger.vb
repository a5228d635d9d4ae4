' Provides one process-wide logger that writes to a custom Windows event log and registers the
' event source if it is missing. getLog creates the single instance lazily. The constructor sets
' validLog, and addEntry writes only when validLog is True. addEntry also swallows write errors,
' so logging never throws to its callers.
Imports System.Diagnostics
Imports System.Net.Sockets
Imports System.Threading.Thread
Imports System.Security.Cryptography

Public Class logger

    Dim tasEventLog As New EventLog
    Shared logField As logger
    Public validLog As Boolean = False

    Private Sub New()

        Dim logFound As Boolean = False

        'see if tas log source has been registered
        Try
            ' If the existence check itself throws, for example for lack of rights to scan logs,
            ' the log is treated as absent and creation is attempted.
            logFound = EventLog.SourceExists("Tas")
        Catch ex As Exception

        End Try


        If Not logFound Then
            Try
                ' Creating an event source needs administrative rights. If this fails, validLog
                ' stays False and every later addEntry call does nothing.
                EventLog.CreateEventSource("TasWorker", "Tas")
                validLog = True
                tasEventLog.Source = "TasWorker"
                tasEventLog.Log = "Tas"
            Catch ex As Exception
                Console.WriteLine("Cannot create TasWorker event log. Please run as administrator.")
            End Try

        Else
            'log exists
            validLog = True
            tasEventLog.Source = "TasWorker"
            tasEventLog.Log = "Tas"
        End If


    End Sub

    Public Shared Function getLog() As logger
        'this is a factory method to allow access to log from anywhere
        If logField Is Nothing Then
            logField = New logger
        End If
        Return logField
    End Function

    Public Sub addEntry(ByVal message As String, ByVal type As EventLogEntryType, ByVal eventNumber As Integer)
        Try
            If validLog Then
                ' Callers pass their own event IDs, such as 64 + 23 = 87 from the adapter lookup.
                tasEventLog.WriteEntry(message, type, eventNumber)
            End If

        Catch ex As Exception
        End Try
    End Sub

End Class
