' Uses AlnoRa as its callers do: HPClientWS through COM's late binding, then ServiceTeste.
Module Exemplo

    Sub Main(args() As String)
        If args.Length <> 3 Then
            Console.WriteLine("Uso: mono exemplo/bin/Debug/net48/Exemplo.exe URL METODO XML")
            Return
        End If
        ' Late binding through COM: the ProgID must be registered, and the member names below are
        ' only checked at run time.
        Dim cliente As Object = CreateObject("AlnoRa.HPClientWS")
        cliente.strURL = args(0)
        ' SendMessage takes the XML before the method name, which is the reverse of the
        ' command-line order.
        Console.WriteLine(cliente.SendMessage(args(2), args(1)))
        Console.WriteLine(cliente.GetByteArray(args(2)))
        Try
            Console.WriteLine(New AlnoRa.WSTeste.ServiceTeste().ManterPaciente(New AlnoRa.WSTeste.Paciente()))
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

End Module
