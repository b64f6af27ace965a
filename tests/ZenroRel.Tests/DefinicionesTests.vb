Public Class DefinicionesTests

    <Fact>
    Public Sub CS_RFC_FormateaRechazaYAceptaEmpleadoSinHomoclave()
        Assert.Equal("ABC-010101-AB1", modACE_Comun.CS_RFC("abc010101ab1"))
        Assert.Equal("XAXX-010101-000", modACE_Comun.CS_RFC("XAXX-010101-000"))
        Assert.Equal("", modACE_Comun.CS_RFC("ABCD0101"))
        Assert.Equal("", modACE_Comun.CS_RFC_Empl("ABC010101AB1"))
        Assert.Equal("GOMA-800101", modACE_Comun.CS_RFC_Empl("GOMA800101"))
    End Sub

End Class
