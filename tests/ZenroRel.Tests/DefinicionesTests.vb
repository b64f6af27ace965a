Public Class DefinicionesTests

    <Fact>
    Public Sub CS_RFC_FormateaRechazaYAceptaEmpleadoSinHomoclave()
        Assert.Equal("ABC-010101-AB1", modACE_Comun.CS_RFC("abc010101ab1"))
        Assert.Equal("XAXX-010101-000", modACE_Comun.CS_RFC("XAXX-010101-000"))
        Assert.Equal("", modACE_Comun.CS_RFC("ABCD0101"))
        Assert.Equal("", modACE_Comun.CS_RFC_Empl("ABC010101AB1"))
        Assert.Equal("GOMA-800101", modACE_Comun.CS_RFC_Empl("GOMA800101"))
    End Sub

    ''' <summary>A date text is read whole; one with a piece that is no number (a time part) fails instead of giving another date.</summary>
    <Fact>
    Public Sub CVFecha_LeeLaFechaOFalla()
        Assert.Equal(#3/15/2024#, modACE_Comun.CVFecha("15 de marzo de 2024"))
        Assert.Equal(Today, modACE_Comun.CVFecha(""))
        Assert.Throws(Of InvalidCastException)(Sub() modACE_Comun.CVFecha("15/03/2024 10:30"))
    End Sub

    ''' <summary>The concepts show by name, the editor opens on the cell's concept, and one chosen (its edit still open) is saved.</summary>
    <Fact>
    Public Sub ConceptoElegidoSeVeYSeGuarda()
        ReportesTests.Datos(False)
        Dim f As frmISR_Define = ReportesTests.Menu("tsmi_ISR_Define", "frmISR_Define")
        Assert.True(f IsNot Nothing, ReportesTests.sUltimos)
        f.cmdModificar.PerformClick()
        Dim fila As DataGridViewRow = f.grdCC.Rows(0), sNumCta As String = fila.Cells("NumCta").Value
        Assert.Equal(fila.Cells("Tipo_Determina").Value, fila.Cells("ISR_Integra1").FormattedValue)
        f.grdCC.CurrentCell = fila.Cells("ISR_Integra1")
        Assert.True(f.grdCC.BeginEdit(True))
        Dim cb As ComboBox = f.grdCC.EditingControl
        Assert.Equal(fila.Cells("ISR_Integra1").Value, cb.Text)
        cb.SelectedIndex = cb.FindStringExact("Devolución de Ingresos")
        ReportesTests.Responder(Sub() f.cmdGuardar.PerformClick())
        Dim ds As DataSet = Nothing
        Assert.False(pfrCC_DataSet2(ds, "NumCta = '" & sNumCta & "'"))
        Assert.Equal(11, CInt(ds.Tables(0).Rows(0)("ISR_Integra")))
        ReportesTests.Responder(Sub() f.Close())
    End Sub

End Class
