Imports System.Configuration
Imports System.IO
Imports FuncionesGenerales_V2
Imports Xunit

' Inicia el sustituto de SQL Server en el puerto del App.config y crea el esquema de Sistemas.
Public Class ServidorDePruebas
    Implements IDisposable

    Public ReadOnly Conexion As String = ConfigurationManager.AppSettings("ConexionSistemas")
    ''' <summary>
    ''' Each fixture gets a new folder named by a fresh GUID, so every run starts with empty
    ''' databases. The port 14330 is fixed, so the ConexionSistemas entry in App.config must point
    ''' at it.
    ''' </summary>
    Private ReadOnly oServidor As New ServidorSql(14330, Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName)

    Public Sub New()
        oServidor.Iniciar()
        ' xUnit builds this fixture once for the whole test class, so the schema in Sistemas.sql
        ' (read from the current directory) is created once before the first test.
        ' TcpListener.Start has already returned, so the connection can be made straight away.
        Call New Operaciones_SQL().EjecutaQuerySQL(File.ReadAllText("Sistemas.sql"), Conexion)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oServidor.Detener()
    End Sub
End Class

Public Class PruebasBaseDeDatos
    Inherits Cultura
    Implements IClassFixture(Of ServidorDePruebas)

    Private ReadOnly sConexion As String
    Private ReadOnly sql As New Operaciones_SQL

    ''' <summary>
    ''' xUnit passes in the shared fixture; only its connection string is kept.
    ''' </summary>
    Public Sub New(ByVal servidor As ServidorDePruebas)
        sConexion = servidor.Conexion
    End Sub

    <Fact>
    Public Sub ConsultaADataSet()
        ' Besides the query's own columns, the first row carries DsCancelado, which holds "1" when
        ' the query succeeded.
        Dim ds As DataSet = sql.TraeDataSetSQL("SELECT 7 AS Id, 'Ana' AS Nombre, 2.5 AS Saldo, NULL AS Nota", sConexion)
        Dim fila As DataRow = ds.Tables(0).Rows(0)
        Assert.Equal(7, fila("Id"))
        Assert.Equal("Ana", fila("Nombre"))
        Assert.Equal(2.5, fila("Saldo"))
        Assert.True(IsDBNull(fila("Nota")))
        Assert.Equal("1", fila("DsCancelado"))
    End Sub

    <Fact>
    Public Sub EscalarDeUnaSentencia()
        ' For a single statement, EjecutaQuerySQL is expected to put the scalar result, as text,
        ' in DsDescError.
        Dim ds As DataSet = sql.EjecutaQuerySQL("SELECT 40 + 2", sConexion)
        Assert.Equal("1", ds.Tables(0).Rows(0)("DsCancelado"))
        Assert.Equal("42", ds.Tables(0).Rows(0)("DsDescError"))
    End Sub

    <Fact>
    Public Sub AccionQuedaEnLaBitacora()
        ' An empty return means success. The quotes inside the message check that the text reaches
        ' the Acciones table intact, and Fecha is stored as today in yyyyMMdd.
        Assert.Equal("", New FuncionesDebugeo().IngresarAccion("Alta", "Cliente 'Ana'"))
        Dim ds As DataSet = sql.TraeDataSetSQL("SELECT Mensaje, Fecha FROM Acciones WHERE Etiqueta = 'Alta'", sConexion)
        Assert.Equal("Cliente 'Ana'", ds.Tables(0).Rows(0)("Mensaje"))
        Assert.Equal(Date.Today.ToString("yyyyMMdd"), ds.Tables(0).Rows(0)("Fecha"))
    End Sub

    <Fact>
    Public Sub SentenciaErroneaDaBanderaCero()
        ' A failing statement does not throw: DsCancelado becomes "0" and DsDescError carries the
        ' server's message, which here is SQLite's wording.
        Dim ds As DataSet = sql.TraeDataSetSQL("SELECT * FROM NoExiste", sConexion)
        Assert.Equal("0", ds.Tables(0).Rows(0)("DsCancelado"))
        Assert.Contains("no such table: NoExiste", ds.Tables(0).Rows(0)("DsDescError"))
        ds = sql.EjecutaQuerySQL("SELEC 1", sConexion)
        Assert.Equal("0", ds.Tables(0).Rows(0)("DsCancelado"))
        Assert.Contains("syntax error", ds.Tables(0).Rows(0)("DsDescError"))
    End Sub
End Class
