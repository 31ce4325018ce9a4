' Provides application-level helpers: the startup folder path, and a routine that appends
' exception details to a text log in that folder. Network cable connect and disconnect events are
' written to the same log.
Imports System.IO
Namespace My
   Partial Friend Class MyApplication
        Public CaminhoSistema As String = System.Windows.Forms.Application.StartupPath

        Public Sub Grava_Log_Erro(ByVal ex As Exception)
            ' The True argument opens the file for appending, so entries build up across runs.
            Dim w As StreamWriter = New StreamWriter(CaminhoSistema & "\Log-Erros-IHM.txt", True)

            w.WriteLine(StrDup(50, "-"))
            w.WriteLine(Date.Now)
            w.WriteLine(ex.Message)
            w.WriteLine(ex.InnerException)
            w.WriteLine("")
            If Not IsNothing(ex.InnerException) Then w.WriteLine(ex.InnerException.StackTrace.ToString)
            w.WriteLine("")

            w.Close()
            w.Dispose()
            w = Nothing
        End Sub

        Private Sub MyApplication_NetworkAvailabilityChanged(sender As Object, e As Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged
            If e.IsNetworkAvailable Then
                ' The status text is wrapped in an Exception so it can reuse the error log. Only
                ' the separator, timestamp and message are written, because there is no inner
                ' exception.
                Grava_Log_Erro(New Exception("Cabo de rede conectado."))
            Else
                Grava_Log_Erro(New Exception("Cabo de rede desconectado."))
            End If
        End Sub
    End Class
End Namespace
