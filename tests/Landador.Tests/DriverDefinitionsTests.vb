Public Class DriverDefinitionsTests

    <Fact>
    Public Sub ProtocolArea_CodiciModbus()
        Assert.Equal(4, CInt(Landador.Driver.ProtocolArea.OutputRegister))
    End Sub

End Class
