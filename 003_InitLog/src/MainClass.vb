' Registers the event log source in the local Application log if it is absent, then writes OK or
' NG to initResult.txt so a caller can read the outcome.
Imports System.IO

Public Class MainClass
    Private Const name As String = "ScannerStorageHelper"

    <STAThread>
    Public Shared Sub Main(ByVal args As String())
        Try
            ' "." is the local machine; checking or creating a source can throw without
            ' administrative rights, which ends in NG.
            If System.Diagnostics.EventLog.SourceExists(name, ".") Then
            Else
                ' 新しいイベントソースを作成
                Dim data As New System.Diagnostics.EventSourceCreationData(name, "Application")
                System.Diagnostics.EventLog.CreateEventSource(data)
            End If

            ' OK covers both an existing source and a newly created one.
            File.WriteAllText("initResult.txt", "OK")

        Catch ex As Exception
            ' The relative path resolves against the current working directory.
            File.WriteAllText("initResult.txt", "NG")
        End Try
    End Sub
End Class
