Public Class StartTests

    <Fact>
    Public Sub HostRegistersEveryCommandOfThePlugIn()
        Dim host = TestHost.Start()
        Try
            For Each name In {"L4AL10SET", "L4AL10PART", "L4AL10L3DIMP", "-L4AL10L3DIMP", "L4AL10LICAD", "L4AL10LICAD1", "L4AL10LICAD2",
                              "L4AL10LICAD3", "L4AL10LICAD4", "L4AL10LICAD5", "L4AL10LICADmod"}
                Assert.Contains(name, host.CommandNames, StringComparer.OrdinalIgnoreCase)
            Next
        Finally
            host.Finish()
        End Try
    End Sub

End Class
