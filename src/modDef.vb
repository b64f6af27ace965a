Imports System.Data.OleDb

''' <summary>
''' Global state of the program (open company and year, installation, user), the enums and the
''' data classes shared by the forms and modules.
''' </summary>
Partial Public Module modDef

#Region "Globales"

    ' ---- Empresa / ejercicio abierto
    Public AP_Ejercicio As Integer                  ' Ejercicio actual
    ''' <summary>
    ''' Set together with AP_Ejercicio; a period number only has meaning within the year held there.
    ''' </summary>
    Public AP_Ejercicio_Periodo As Integer          ' Periodo (mes 1..12)
    Public AP_Ejercicio_PerTipo As Integer          ' Meses por periodo: 0, 1, 2, 3, 4, 6, 12 (0 = el mes de la fecha)
    ''' <summary>
    ''' The start and end dates of the current period are left at Date.MinValue until code assigns
    ''' them, so a date compared against them before then falls outside the range.
    ''' </summary>
    Public AP_Ejercicio_PerInicio As Date
    Public AP_Ejercicio_PerFin As Date
    Public AP_MesRecalculo As Integer               ' Primer periodo por recalcular; 0 = ninguno, -1 = verificar afectables
    Public AP_Cierre_Ejercicio As Boolean
    Public AP_DBg_EMA As String = ""                ' GUID de la empresa abierta; "" = ninguna
    Public AP_DBu_EMA As String = ""                ' Archivo del ejercicio abierto
    Public AP_DBus_EMA As String = ""               ' Archivo de la empresa (SEM)
    Public AP_DBuc_EMA As String = ""               ' Archivo de CFDIs
    ' The trial balance comes from the pólizas (frmBal_Balanza) unless the year holds only a
    ' captured or imported trial balance and no póliza (frmBal_Cons). It is asked when the menu is
    ' used, so an import or a new póliza counts at once.
    Public ReadOnly Property AP_Empresa_Contab As Boolean
        Get
            ' The property runs two Count(*) queries every time it is read, so the answer tracks
            ' the tables as they are at that moment; it needs cnnEMA pointing at the open year.
            Dim dsContab As New DataSet
            Call New OleDb.OleDbDataAdapter("SELECT Count(*) FROM Poliza", cnnEMA).Fill(dsContab, "Pol")
            Call New OleDb.OleDbDataAdapter("SELECT Count(*) FROM Balanza_Movimientos", cnnEMA).Fill(dsContab, "Bal")
            ' With pólizas the answer is True whatever the trial balance holds; with no pólizas
            ' and 0 trial-balance rows it is also True; only 0 pólizas with, say, 40 trial-balance
            ' rows gives False. The Object-to-number comparisons are resolved late-bound at run
            ' time.
            Return dsContab.Tables("Pol").Rows(0)(0) > 0 OrElse dsContab.Tables("Bal").Rows(0)(0) = 0
        End Get
    End Property
    Public AP_CC_Config As Boolean                  ' Catálogo de cuentas configurado

    ' ---- Formato del catálogo de cuentas
    Public AP_CCF_Txt As String = "0"               ' Máscara como texto ("XXX-XX" o "Formato Libre")
    ''' <summary>
    ''' For example, the text mask "XXX-XX" becomes "000-00" here.
    ''' </summary>
    Public AP_CC_Formato As String = "0"            ' Máscara numérica (X -> 0)
    Public AP_CCF_ManejoBloques As String = "XX"
    Public AP_CCF_Numerico As Boolean = True
    Public AP_CCF_SinSubCta As Boolean
    Public AP_CC_NivelDetermanaISR As Short = 3     ' 2..4

    ' ---- Banderas de la empresa
    Public AP_OpenSSL As Boolean
    Public AP_TimbradoContabilidad As Boolean
    Public AP_TimbradoClieCerSaltoLinea As Boolean
    Public AP_CertDirecto As Boolean

    ' ---- Instalación / usuario
    Public AP_Ubicacion As String = ""              ' Carpeta del programa, termina en "\"
    Public AP_DB_Ubicacion As String = ""           ' Carpeta de datos, termina en "\"
    Public AP_TT_Ubicacion As String = ""           ' Carpeta del archivo de tablas TT26.md_
    Public AP_TipoAuto As String = ""               ' Tipo de instalación (TipoSeguridad)
    Public AP_Autoriza As String = ""               ' Código de autorización
    Public AP_EsEducacion As Boolean
    Public IdUsuarioAct As Long                     ' Usuario firmado; 0 = ninguno

    ''' <summary>
    ''' As a Const, its value is copied into every place that uses it when the code is compiled.
    ''' </summary>
    Public Const ACE_NuevoRegistro As Long = -1

    Public Class Constantes
        ''' <summary>
        ''' -1 is also the SelectedIndex that a ComboBox reports when no item is selected.
        ''' </summary>
        Public Const cCmbSinNada As Integer = -1
    End Class

#End Region

#Region "Enumeraciones"

    ''' <summary>
    ''' eTabla, ACE_ESTADO and Estado all use 0, 1 and 2 for consult or list, modify and new, so
    ''' converting between them by number keeps the meaning; only eTabla adds -1 for leaving without
    ''' saving.
    ''' </summary>
    Public Enum eTabla
        SalirSinGrabar = -1
        Listar = 0
        Modificar = 1
        Nuevo = 2
    End Enum

    Public Enum ACE_ESTADO
        CONSULTA = 0
        MODIFICAR = 1
        NUEVO = 2
    End Enum

    Public Enum Estado
        Consulta = 0
        Modificar = 1
        Nuevo = 2
    End Enum

    ''' <summary>
    ''' The values are the signed steps -1, 0 and +1, so a member can be added directly to a
    ''' position as an offset.
    ''' </summary>
    Public Enum ACE_Posicion
        ANT = -1
        CTR = 0
        SIG = 1
    End Enum

    ''' <summary>
    ''' Mes is 0, the default value of the enum, so a variable of this type that is never assigned
    ''' already holds Mes.
    ''' </summary>
    Public Enum ACE_Periodos
        Mes = 0
    End Enum

    ''' <summary>
    ''' Claves SAT (c_RegimenFiscal). Constantes Integer y no Enum: se asignan a
    ''' ComboBox.SelectedValue, cuyos valores son Integer.
    ''' </summary>
    Public NotInheritable Class ISR_TipoRegimen
        ''' <summary>
        ''' These are Integer constants, so they compare directly with a SelectedValue of Integer
        ''' without a cast.
        ''' </summary>
        Public Const PM_Regimen_General As Integer = 601
        Public Const PF_Arrendamiento As Integer = 606
        Public Const PF_ActEmpProf As Integer = 612
        Public Const PF_IncFiscal As Integer = 621
        ''' <summary>
        ''' Both 626 constants have the same value, so a SelectedValue of 626 matches either name
        ''' and cannot by itself tell a natural person from a legal entity.
        ''' </summary>
        Public Const PF_Regimen_Simplificado_Confianza As Integer = 626
        Public Const PM_Regimen_Simplificado_Confianza As Integer = 626
    End Class

    Public Enum enmIVA_Tipo
        Trasladado = 0
        Acreditado = 1
        RetenidoEfect = 2
    End Enum

    ' Manejo especial de pfaCB_Periodo
    Public Enum tpPoliza As Byte
        ''' <summary>
        ''' tpPoliza and CB_PeriodoDatos share the values 5 and 98 on a Byte base, so every value of
        ''' either enum must stay between 0 and 255.
        ''' </summary>
        Diario = 5
        Cierre = 98
    End Enum

    Public Enum CB_PeriodoDatos As Byte
        tiNice = 5
        tiNice_E_AcumCtas = 98
    End Enum

    <Flags>
    Public Enum TipoCFDI
        Todos = 0
        Ingresos = 1
        Egresos = 2
        Pagos = 4
        Nómina = 8
        Traslados = 16
        PagosCfdiOriginal = 32
    End Enum

#End Region

#Region "Listas para ComboBox"

    ''' <summary>
    ''' pfrEMS_Ejercicios binds lists of this class with DisplayMember "name" and ValueMember "id";
    ''' the bindings find these properties by their text names, so renaming a property breaks them
    ''' without any compile error.
    ''' </summary>
    Public Class ComboList
        Public Property id As Integer
        Public Property name As String
        Public Sub New(ByVal id As Integer, ByVal name As String)
            Me.id = id
            Me.name = name
        End Sub
        ' Lo que muestra una lista que no toma DisplayMember (ToolStripComboBox en Mono)
        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class

    ''' <summary>
    ''' Equals is overridden so that a plain string compares against id.
    ''' </summary>
    Public Class ComboListStr
        Public Property id As String
        Public Property name As String
        Public Sub New(ByVal id As String, ByVal name As String)
            Me.id = id
            Me.name = name
        End Sub
        ' Array.IndexOf(Lista, "AF") localiza el elemento por su clave
        Public Overrides Function Equals(obj As Object) As Boolean
            If TypeOf obj Is String Then Return id = CStr(obj)
            ' Any argument that is not a string falls back to Object.Equals, which is reference
            ' equality: two separate instances with the same id and name are not equal.
            Return MyBase.Equals(obj)
        End Function
        Public Overrides Function GetHashCode() As Integer
            ' The hash also comes from object identity, which matches the reference equality used
            ' between two instances.
            Return MyBase.GetHashCode()
        End Function
    End Class

    ''' <summary>
    ''' There is no constructor, so fields are set one by one, and the text property is nombre
    ''' rather than name, so a list bound to this class needs DisplayMember "nombre".
    ''' </summary>
    Public Class ComboListLong
        Public Property id As Long
        Public Property nombre As String
    End Class

#End Region

#Region "Clases de datos"

    ' Ligada a grdIMP (frmIMP_CatCtas): el orden de las propiedades es el de las columnas
    Public Class IMP_CatCtas
        Public Property id As Long
        Public Property importar As Boolean
        Public Property NumCta As String
        Public Property NomCta As String
        Public Property SubCtaDe As String
        Public Property Acredora As Boolean
        Public Property Nivel As Integer
        Public Property TipoCta As String
        Public Property CodAgrup As String
        ''' <summary>
        ''' The parameters follow the property order, so a call that passes its arguments by
        ''' position must keep that order.
        ''' </summary>
        Public Sub New(ByVal id As Long, ByVal importar As Boolean, ByVal NumCta As String, ByVal NomCta As String,
                       ByVal SubCtaDe As String, ByVal Acredora As Boolean, ByVal Nivel As Integer,
                       ByVal TipoCta As String, ByVal CodAgrup As String)
            Me.id = id
            Me.importar = importar
            Me.NumCta = NumCta
            Me.NomCta = NomCta
            Me.SubCtaDe = SubCtaDe
            Me.Acredora = Acredora
            Me.Nivel = Nivel
            Me.TipoCta = TipoCta
            Me.CodAgrup = CodAgrup
        End Sub
    End Class

    ' Ligada a grdIMP (frmIMP_PolizasDatos); id es el estado de la verificación
    Public Class IMP_Poliza
        Public Property id As Integer
        Public Property importar As Boolean
        Public Property TipoPoliza As String
        Public Property NumPoliza As Long
        Public Property fPoliza As Date
        Public Property Periodo As Integer
        Public Property Concepto As String
        Public Property IdCta As Long
        Public Property NumCta As String
        Public Property NomCta As String
        Public Property Debe As Double
        Public Property Haber As Double
        Public Property Referencia As String
        Public Sub New(ByVal id As Integer, ByVal importar As Boolean, ByVal TipoPoliza As String, ByVal NumPoliza As Long,
                       ByVal fPoliza As Date, ByVal Periodo As Integer, ByVal Concepto As String, ByVal IdCta As Long,
                       ByVal NumCta As String, ByVal NomCta As String, ByVal Debe As Double, ByVal Haber As Double,
                       ByVal Referencia As String)
            Me.id = id
            Me.importar = importar
            Me.TipoPoliza = TipoPoliza
            Me.NumPoliza = NumPoliza
            Me.fPoliza = fPoliza
            Me.Periodo = Periodo
            Me.Concepto = Concepto
            Me.IdCta = IdCta
            Me.NumCta = NumCta
            Me.NomCta = NomCta
            Me.Debe = Debe
            Me.Haber = Haber
            Me.Referencia = Referencia
        End Sub
    End Class

    ' Ligada a grdIMP (frmIMP_Bal_Datos); id = Balanza_Movimientos.Id, 0 = nuevo
    Public Class IMP_Balanza_Mov
        Public Property id As Long
        Public Property importar As Boolean
        Public Property existente As Boolean
        Public Property IdCta As Long
        Public Property NumCta As String
        Public Property NomCta As String
        Public Property SdoIni As Double
        Public Property Debe As Double
        Public Property Haber As Double
        Public Property SdoFin As Double
    End Class

    ' Ligada a grdBal (frmBal_Balanza); importes como texto con formato, TipoCta = nivel ("-1" = SUMAN)
    Public Class Bal_Movimientos
        Public Property IdCta As Long
        Public Property TipoCta As String
        Public Property NumCta As String
        Public Property NomCta As String
        Public Property SdoIni_Deudor As String
        Public Property SdoIni_Acreed As String
        Public Property Debe As String
        Public Property Haber As String
        Public Property SdoFin_Deudor As String
        Public Property SdoFin_Acreed As String
        Public Sub New(ByVal IdCta As Long, ByVal TipoCta As String, ByVal NumCta As String, ByVal NomCta As String,
                       ByVal SdoIni_Deudor As String, ByVal SdoIni_Acreed As String, ByVal Debe As String, ByVal Haber As String,
                       ByVal SdoFin_Deudor As String, ByVal SdoFin_Acreed As String)
            Me.IdCta = IdCta
            Me.TipoCta = TipoCta
            Me.NumCta = NumCta
            Me.NomCta = NomCta
            Me.SdoIni_Deudor = SdoIni_Deudor
            Me.SdoIni_Acreed = SdoIni_Acreed
            Me.Debe = Debe
            Me.Haber = Haber
            Me.SdoFin_Deudor = SdoFin_Deudor
            Me.SdoFin_Acreed = SdoFin_Acreed
        End Sub
    End Class

    ' Complemento de pago de una póliza (Cheque, Transferencia, Otro método)
    Public Structure Pol_Compl_Pagos
        Public IdCompl As Long
        Public IdCtaBan As Long
        Public TipoCompl As String
        Public TipoFormaPago As String
        Public NumDoc As String
        Public RFC As String
        Public Nombre As String
        Public Fecha As Date
        Public Monto As Double
        Public Moneda As String
        Public TipoCmbio As Double
        Public BanEmisNal As String
        Public BanEmisExt As String
        Public CtaOri As String
        Public BancoDestNal As String
        Public BancoDestExt As String
        Public CtaDest As String
        ''' <summary>
        ''' A Structure also keeps its implicit parameterless constructor, which leaves every field
        ''' at 0, Nothing or Date.MinValue.
        ''' </summary>
        Public Sub New(ByVal IdCompl As Long, ByVal IdCtaBan As Long, ByVal TipoCompl As String, ByVal TipoFormaPago As String,
                       ByVal NumDoc As String, ByVal RFC As String, ByVal Nombre As String, ByVal Fecha As Date,
                       ByVal Monto As Double, ByVal Moneda As String, ByVal TipoCmbio As Double,
                       ByVal BanEmisNal As String, ByVal BanEmisExt As String, ByVal CtaOri As String,
                       ByVal BancoDestNal As String, ByVal BancoDestExt As String, ByVal CtaDest As String)
            Me.IdCompl = IdCompl
            Me.IdCtaBan = IdCtaBan
            Me.TipoCompl = TipoCompl
            Me.TipoFormaPago = TipoFormaPago
            Me.NumDoc = NumDoc
            Me.RFC = RFC
            Me.Nombre = Nombre
            Me.Fecha = Fecha
            Me.Monto = Monto
            Me.Moneda = Moneda
            Me.TipoCmbio = TipoCmbio
            Me.BanEmisNal = BanEmisNal
            Me.BanEmisExt = BanEmisExt
            Me.CtaOri = CtaOri
            Me.BancoDestNal = BancoDestNal
            Me.BancoDestExt = BancoDestExt
            Me.CtaDest = CtaDest
        End Sub
    End Structure

    ' Complementos (CN, CO, CE, CH, TR, OM) de un movimiento de póliza para el XML
    Public Class Pol_XML_Compl
        Public IdCompl As Long
        Public TipoCompl As String
        Public ColSerie As String
        Public TipoComplTxt As String
        Public NumDoc As String
        Public RFC As String
        Public Nombre As String
        Public Fecha As Date
        Public Monto As Double
        Public Moneda As String
        Public TipoCmbio As Double
        Public BanEmisNal As String
        Public BanEmisExt As String
        Public CtaOri As String
        Public BancoDestNal As String
        Public BancoDestExt As String
        Public CtaDest As String
        Public Sub New(ByVal IdCompl As Long, ByVal TipoCompl As String, ByVal ColSerie As String, ByVal TipoComplTxt As String,
                       ByVal NumDoc As String, ByVal RFC As String, ByVal Nombre As String, ByVal Fecha As Date,
                       ByVal Monto As Double, ByVal Moneda As String, ByVal TipoCmbio As Double,
                       ByVal BanEmisNal As String, ByVal BanEmisExt As String, ByVal CtaOri As String,
                       ByVal BancoDestNal As String, ByVal BancoDestExt As String, ByVal CtaDest As String)
            Me.IdCompl = IdCompl
            Me.TipoCompl = TipoCompl
            Me.ColSerie = ColSerie
            Me.TipoComplTxt = TipoComplTxt
            Me.NumDoc = NumDoc
            Me.RFC = RFC
            Me.Nombre = Nombre
            Me.Fecha = Fecha
            Me.Monto = Monto
            Me.Moneda = Moneda
            Me.TipoCmbio = TipoCmbio
            Me.BanEmisNal = BanEmisNal
            Me.BanEmisExt = BanEmisExt
            Me.CtaOri = CtaOri
            Me.BancoDestNal = BancoDestNal
            Me.BancoDestExt = BancoDestExt
            Me.CtaDest = CtaDest
        End Sub
    End Class

    ' Certificado (e.firma "Fiel" o "CSD") de la tabla EM_CSD
    Partial Public Class Certificados
        Public Id As Long
        Public TipoCer As String
        Public Serie As String
        Public InicioVigencia As Date
        Public FinVigencia As Date
        Public UbicCer As String
        Public UbicKey As String
        Public Contrasena As String
        Public eFirmaGuardada As Boolean
        Public ContrasenaGuardada As Boolean
        Public Activo As Boolean
        Public UsoCer As String
        Public UsoExtCer As String
        Public VerificaRfcCer As String
        Public VerificaClavePrivada As String
        Public VerificaContrasena As String
        Public cer As String
        Public key As String
        Public bCer As Byte()
        Public bKey As Byte()
    End Class

    Public Class Poliza
        Public IdPoliza As Long
        Public NumPoliza As Long
        Public TipoPoliza As String
        Public ClasePoliza As String
        Public FechaPoliza As Date
        Public Concepto As String
        Public Periodo As Integer
        Public Ejercicio As Integer
        Public Mes As Integer
        Public FechaRegistro As Date
        Public TipoSAT As String
        Public IdUsuarioAlta As Long
        Public IdUsuarioUMod As Long
        Public FechaUMod As Date
        Public Moneda As String
        Public TipoCambio As Double
        Public Exportar As Boolean
        Public NumUnIdenPol As String
        Public IdPol_RefIE As Long
        ''' <summary>
        ''' The empty constructor leaves the ids at 0, the strings at Nothing and the dates at
        ''' Date.MinValue, so callers fill the fields afterwards.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' The 19 parameters follow the field order. Periodo, Ejercicio and Mes are stored as
        ''' given, and nothing checks that they agree with FechaPoliza.
        ''' </summary>
        Public Sub New(ByVal IdPoliza As Long, ByVal NumPoliza As Long, ByVal TipoPoliza As String, ByVal ClasePoliza As String,
                       ByVal FechaPoliza As Date, ByVal Concepto As String, ByVal Periodo As Integer, ByVal Ejercicio As Integer,
                       ByVal Mes As Integer, ByVal FechaRegistro As Date, ByVal TipoSAT As String, ByVal IdUsuarioAlta As Long,
                       ByVal IdUsuarioUMod As Long, ByVal FechaUMod As Date, ByVal Moneda As String, ByVal TipoCambio As Double,
                       ByVal Exportar As Boolean, ByVal NumUnIdenPol As String, ByVal IdPol_RefIE As Long)
            Me.IdPoliza = IdPoliza
            Me.NumPoliza = NumPoliza
            Me.TipoPoliza = TipoPoliza
            Me.ClasePoliza = ClasePoliza
            Me.FechaPoliza = FechaPoliza
            Me.Concepto = Concepto
            Me.Periodo = Periodo
            Me.Ejercicio = Ejercicio
            Me.Mes = Mes
            Me.FechaRegistro = FechaRegistro
            Me.TipoSAT = TipoSAT
            Me.IdUsuarioAlta = IdUsuarioAlta
            Me.IdUsuarioUMod = IdUsuarioUMod
            Me.FechaUMod = FechaUMod
            Me.Moneda = Moneda
            Me.TipoCambio = TipoCambio
            Me.Exportar = Exportar
            Me.NumUnIdenPol = NumUnIdenPol
            Me.IdPol_RefIE = IdPol_RefIE
        End Sub
    End Class

    Public Class Mov_Poliza
        Public IdMovPoliza As Long
        Public IdPoliza As Long
        Public IdCta As Long
        Public Concepto As String
        Public Debe As Double
        Public Haber As Double
        Public Moneda As String
        Public TipCamb As Double
        Public MovVerif As Boolean
        Public IdMovCFDI As Long
        Public IdMovComplFA As Long
        Public IdMovComplPA As Long
        ''' <summary>
        ''' The 12 parameters follow the field order. The CFDI and complement ids are stored as
        ''' passed, and no link to other records is checked.
        ''' </summary>
        Public Sub New(ByVal IdMovPoliza As Long, ByVal IdPoliza As Long, ByVal IdCta As Long, ByVal Concepto As String,
                       ByVal Debe As Double, ByVal Haber As Double, ByVal Moneda As String, ByVal TipCamb As Double,
                       ByVal MovVerif As Boolean, ByVal IdMovCFDI As Long, ByVal IdMovComplFA As Long, ByVal IdMovComplPA As Long)
            Me.IdMovPoliza = IdMovPoliza
            Me.IdPoliza = IdPoliza
            Me.IdCta = IdCta
            Me.Concepto = Concepto
            Me.Debe = Debe
            Me.Haber = Haber
            Me.Moneda = Moneda
            Me.TipCamb = TipCamb
            Me.MovVerif = MovVerif
            Me.IdMovCFDI = IdMovCFDI
            Me.IdMovComplFA = IdMovComplFA
            Me.IdMovComplPA = IdMovComplPA
        End Sub
    End Class

    Public Class Edu_Maestros
        Public Id As Long
        Public Maestro As String
        Public Correo As String
        Public Verificado As Boolean
    End Class

    Public Class Edu_Alumnos
        ''' <summary>
        ''' This id identifies a student-subject pair, so one student can appear once for each
        ''' subject.
        ''' </summary>
        Public Id As Long                               ' Id de alumno-materia
        Public Alumno As String
        Public Materia As String
        Public Correo As String
        Public Verificado As Boolean
    End Class

#End Region

#Region "Funciones"

    ''' <summary>
    ''' Nombre del tipo de póliza (tabla Poliza_Tipos del ejercicio abierto), p. ej. "ING" -> "Ingreso".
    ''' Devuelve "" si el código no existe.
    ''' </summary>
    Public Function pfrEM_TipoPolizaStr(ByVal sCodigo As String) As String
        ' Any run-time error jumps to Error_Handler, which shows a message and returns "", so a
        ' caller cannot tell a failure from an unknown code.
        On Error GoTo Error_Handler

        Dim cstrError As String = "Error al verificar los tipos de pólizas"
        Dim sSQL As String
        Dim adptr As OleDbDataAdapter
        Dim dst As DataSet
        Dim sValor As String = ""

        ' OleDb binds ? placeholders by position, so the name given to AddWithValue is only a
        ' label; the order of parameters is what matters.
        sSQL = "SELECT * FROM Poliza_Tipos " &
               "WHERE (TipoPoliza = ?)"
        adptr = New OleDbDataAdapter(sSQL, cnnEMA)
        ' If(sCodigo, "") turns Nothing into "", so the command never receives a Nothing value.
        ' That empty code matches no row unless such a type exists, and the result is then "".
        adptr.SelectCommand.Parameters.AddWithValue("TipoPoliza", If(sCodigo, ""))
        dst = New DataSet()
        adptr.Fill(dst, "Poliza_Tipos")

        ' When several rows share the code, only the first one returned is used.
        If dst.Tables("Poliza_Tipos").Rows.Count > 0 Then
            If Not IsDBNull(dst.Tables("Poliza_Tipos").Rows(0).Item("Tipo")) Then
                ' The Object value is converted to String implicitly. A DBNull is skipped by the
                ' check above, so the result stays "".
                sValor = dst.Tables("Poliza_Tipos").Rows(0).Item("Tipo")
            End If
        End If

        adptr.Dispose()
        dst.Dispose()
        ' Returning here keeps a successful call from falling through into Error_Handler.
        Return sValor

Error_Handler:
        ' The error number and description are added to the fixed text shown to the user.
        If Err.Number <> 0 Then cstrError = cstrError & ControlChars.NewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        MsgBox(cstrError, MsgBoxStyle.Information, "ZenroRel")
        Return ""
    End Function

    ''' <summary>
    ''' Llena el combo con los ejercicios, del año actual hacia atrás hasta 2014
    ''' (igual que pfrEMS_Ejercicio de frmAP_Menu). Devuelve True sólo en caso de error.
    ''' </summary>
    Public Function pfrEMS_Ejercicios(ByVal cb As ComboBox) As Boolean
        On Error GoTo L_Err

        Dim lcLista As List(Of ComboList)

        lcLista = New List(Of ComboList)
        ' The years run from newest to oldest. For a current year twelve years after 2014, the
        ' list holds thirteen entries, and if the clock year were earlier than 2014 the list would
        ' be empty.
        For L_Ejercicio As Integer = Date.Today.Year To 2014 Step -1
            lcLista.Add(New ComboList(L_Ejercicio, CStr(L_Ejercicio)))
        Next

        ' Binding a non-empty list makes its first entry, the current year, the selected item.
        cb.DataSource = lcLista
        cb.DisplayMember = "name"
        cb.ValueMember = "id"

        ' On success the function ends here with the Boolean default of False, which is why True
        ' signals an error.
        Exit Function
L_Err:
        MsgBox("Error al cargar los ejercicios." _
                & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description _
                , MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "ZenroRel")
        ' True is set only on this path, after the message has been shown.
        pfrEMS_Ejercicios = True
    End Function

#End Region

End Module
