' Stands in for the attachment service: hosts the client's own contract at the address in
' App.config, on this machine only, until the process is stopped.
Module Program

    Sub Main()
        Directory.CreateDirectory(Path.Combine(AttachService.DataFolder, "temp"))
        Using host As New ServiceHost(GetType(AttachService))
            host.Open()
            For Each endpoint As Description.ServiceEndpoint In host.Description.Endpoints
                Console.WriteLine("Attachment service stand-in listening on " & endpoint.Address.ToString())
            Next
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Using
    End Sub

End Module
