''' <summary>Users, login and education, and their rules.</summary>
Public Class UsuariosTests

    ' New user through pfrUS_Alta; its id is read from IdUsuarioAct (boPonerUsAct) and the session restored.
    Private Function Alta(sNombre As String, sClave As String, lVerif As Long, sCorreo As String, Optional lIdMateria As Long = 0) As Long
        ' Saving and restoring the active user makes Alta side-effect free, so Escuela can chain
        ' three Alta calls and the caller still acts as whoever was logged in before.
        Dim lAnt As Long = IdUsuarioAct
        Assert.False(pfrUS_Alta(sNombre, sClave, "", False, True, lVerif, sCorreo, lIdMateria))
        Dim lId As Long = IdUsuarioAct
        IdUsuarioAct = lAnt
        Return lId
    End Function

    Private Sub Educacion(bo As Boolean)
        ' Both globals change together, and ImportarDatosEducacion resets them in its Finally so
        ' later tests run in single-user mode even if an assertion fails.
        AP_EsEducacion = bo
        AP_TipoAuto = If(bo, "EDUCACION", "MONOUSUARIO")
    End Sub

    ' Teacher with one subject and one student in it; returns (teacher, subject, student).
    Private Function Escuela() As Long()
        ' A verification value of -100 yields user type 100 (teacher) and -1000 yields type 1000
        ' (student), as the assertions in the later tests show.
        Dim lMaestro As Long = Alta("Maestra Ruiz", "", -100, "ruiz@escuela.edu.mx")
        Assert.True(pfrUS_MateriaAgregar(lMaestro, "Contabilidad I"))
        Dim ds As New DataSet
        Assert.False(pfrUS_MateriaDataSet(lMaestro, Nothing, ds, True))
        ' Only one subject has been added for this teacher, so row 0 is "Contabilidad I".
        Dim lMateria As Long = CLng(ds.Tables("Materias").Rows(0)("IdMateria"))
        Dim lAlumno As Long = Alta("Alumno Pérez", "", -1000, "perez@escuela.edu.mx", lMateria)
        Return {lMaestro, lMateria, lAlumno}
    End Function

    <Fact> Public Sub CambiarUsuario_y_ClaveErronea()
        Entorno.Preparar()
        Dim lAna As Long = Alta("Ana", "clave1", 0, "")
        ' A negative result means a wrong password; a correct one gives zero or more (0 in
        ' ModificarDatosPropios).
        Assert.True(pfrUS_VerifPWD(lAna, "mala") < 0)
        Assert.True(pfrUS_VerifPWD(lAna, "clave1") >= 0)
        pfrUS_CerrarSesion()
        ' With the session closed and the id zeroed, the assertion after the form can only pass if
        ' clicking OK with the right password logged Ana in.
        IdUsuarioAct = 0
        Using f As New frmUS_Act
            f.Show()
            Application.DoEvents()
            f.cbUsuario.SelectedIndex = f.cbUsuario.FindStringExact("Ana")
            f.txClave.Text = "clave1"
            f.cmdOK.PerformClick()
        End Using
        Assert.Equal(lAna, IdUsuarioAct)
    End Sub

    <Fact> Public Sub ModificarDatosPropios()
        Entorno.Preparar()
        IdUsuarioAct = Alta("Beto", "uno", 0, "")
        Assert.False(pfrUS_Modificar("Beto López", "dos", "", False, True))
        Dim boAdmin As Boolean, boEquipo As Boolean, sVerif As String = ""
        Assert.Equal("Beto López", pfrUS_Nombre(IdUsuarioAct, boAdmin, boEquipo, sVerif))
        Assert.True(boEquipo)
        Assert.Equal(0L, pfrUS_VerifPWD(IdUsuarioAct, "dos"))
        Assert.True(pfrUS_VerifPWD(IdUsuarioAct, "uno") < 0)
    End Sub

    <Fact> Public Sub AltaUsuarios_y_SinUsuariosEntraSinPreguntar()
        Entorno.Preparar()
        Dim lAntes As Long = pfrUS_ExistUS()
        Alta("Carla", "c", 0, "")
        Assert.Equal(lAntes + 1, pfrUS_ExistUS())
        Assert.True(pfrUS_ExisteAdmin() >= 1)
        ' Turning both settings on lets frmUS_Act, which is only shown and never clicked, set a
        ' non-zero active user by itself; the settings are switched back off at the end so later
        ' tests get the login prompt.
        Assert.False(pfrUS_ManejoUS_Guardar(True, True))
        Dim boNoAdmin As Boolean, boNoUS As Boolean
        pfrUS_ManejoUS_Consulta(boNoAdmin, boNoUS)
        Assert.True(boNoAdmin And boNoUS)
        IdUsuarioAct = 0
        Using f As New frmUS_Act
            f.Show()
            Application.DoEvents()
        End Using
        Assert.NotEqual(0L, IdUsuarioAct)
        Assert.False(pfrUS_ManejoUS_Guardar(False, False))
    End Sub

    <Fact> Public Sub ImportarDatosEducacion()
        Entorno.Preparar()
        Educacion(True)
        Try
            Escuela()
            Dim sMsg As String = ""
            Dim aDatos() As String = pfrUS_EDU_Exportar(sMsg)
            ' Joining with "~" and splitting again sends the export through a single string, like
            ' the file the user would move between machines.
            Dim sArchivo As String = Join(aDatos, "~")
            ' A fresh environment between export and import means the teacher, subject and student
            ' found afterwards can only have come from the imported data.
            Entorno.Preparar()
            Educacion(True)
            Assert.True(pfrUS_EDU_Importar(sArchivo.Split("~"c), sMsg))
            Dim oMaestro = pfrUS_MaestrosListado().Single(Function(m) m.Correo = "ruiz@escuela.edu.mx")
            Dim lista = pfrUS_AlumnosMateriaListado(oMaestro.Id)
            Assert.Equal("Alumno Pérez", lista.Single().Alumno)
            Assert.Equal("Contabilidad I", lista.Single().Materia)
            ' Re-exporting after the import gives as many lines as the first export, so nothing
            ' was dropped or duplicated.
            Assert.Equal(aDatos.Length, pfrUS_EDU_Exportar(sMsg).Length)
        Finally
            Educacion(False)
        End Try
    End Sub

    <Fact> Public Sub Maestros_AltaValidarEliminar()
        Entorno.Preparar()
        Dim lMaestro As Long = Alta("Maestro Gil", "", -100, "gil@escuela.edu.mx")
        Assert.Equal(100L, pfrUS_TipoUsuario(lMaestro, "", ""))
        ' A new teacher starts unverified until pfrUS_MaestrosValidar marks it.
        Assert.False(pfrUS_MaestrosListado().Single(Function(m) m.Id = lMaestro).Verificado)
        Assert.True(pfrUS_MaestrosValidar(lMaestro))
        Assert.True(pfrUS_MaestrosListado().Single(Function(m) m.Id = lMaestro).Verificado)
        Assert.True(pfrUS_MaestrosEliminar(lMaestro))
        Assert.DoesNotContain(pfrUS_MaestrosListado(), Function(m) m.Id = lMaestro)
    End Sub

    <Fact> Public Sub MateriaAlumnos_ValidarEliminar()
        Entorno.Preparar()
        Dim a() As Long = Escuela()
        Assert.Equal(a(0), pfrUS_MateriaMaestro(a(1)))
        Assert.Equal(1000L, pfrUS_TipoUsuario(a(2), "", ""))
        Dim oReg = pfrUS_AlumnosMateriaListado(a(0)).Single()
        Assert.False(oReg.Verificado)
        ' Once the enrolment is validated, the verification output for the student becomes the
        ' student's email.
        Assert.True(pfrUS_AlumnosMateiaValidar(oReg.Id))
        Dim sVerif As String = ""
        pfrUS_TipoUsuario(a(2), "", sVerif)
        Assert.Equal("perez@escuela.edu.mx", sVerif)
        Assert.True(pfrUS_AlumnosMateiaEliminar(oReg.Id))
        Assert.Empty(pfrUS_AlumnosMateriaListado(a(0)))
    End Sub

    <Fact> Public Sub Regla_AlumnoSinValidarNiMateria_NoCreaEmpresa()
        Entorno.Preparar()
        ' frmEMS_Alta.subInicializar refuses a type below 100 or an empty verification, and a
        ' student without subjects; pfrSEM_Abrir refuses a student company without a subject.
        Dim lAlumno As Long = Alta("Sin Materia", "", -1000, "sinmateria@escuela.edu.mx")
        ' Starting from "x" shows that the call overwrites the value with "" for a student who has
        ' no validated subject.
        Dim sVerif As String = "x"
        Assert.Equal(1000L, pfrUS_TipoUsuario(lAlumno, "", sVerif))
        Assert.Equal("", sVerif)
        Dim ds As New DataSet
        Assert.False(pfrUS_MateriaDataSet(lAlumno, Nothing, ds, False))
        Assert.Equal(0, ds.Tables("Materias").Rows.Count)
        ' A verification value of 10 gives a type below 100, which the creation form refuses just
        ' like an unverified student.
        Dim lAdminEdu As Long = Alta("Dirección Escolar", "asesor", 10, "")
        Assert.True(pfrUS_TipoUsuario(lAdminEdu, "", "") < 100)
    End Sub
End Class
