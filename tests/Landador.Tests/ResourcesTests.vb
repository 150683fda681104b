Imports System.Globalization
Imports System.Threading
Imports Landador.Risorse

Public Class ResourcesTests

    ''' <summary>
    ''' Load runs twice, so the checks below also cover a configuration that has been loaded more
    ''' than once.
    ''' </summary>
    <Fact>
    Public Sub Configuration_TabelleDelDriverModbus()
        Dim config As New Landador.Risorse.Configuration
        config.Load()
        config.Load()
        With config.Definition
            ' Registri a 16 bit per tipo di dato: Int16, Float, Double, Int64.
            Assert.Equal({1, 2, 4, 4}, {1, 4, 5, 9}.Select(Function(t) .ElencoTipoDati.FindByID(t).NumElem))
            ' Codici funzione di lettura/scrittura per area (0 coil, 1 ingressi, 3 input reg., 4 holding reg.).
            Assert.Equal({1, 15, 2, 0, 4, 0, 3, 16},
                         {0, 1, 3, 4}.SelectMany(Function(a)
                                                     ' Each area's lookup uses data type 0 and PLC type 0
                                                     ' and yields a read and write pair, flattened in
                                                     ' area order: area 0 gives 1 and 15, and area 4
                                                     ' gives 3 and 16.
                                                     Dim r = .TipoDati.FindByIDTipoDatiIDAreaIDTipoPLC(0, a, 0)
                                                     Return {CInt(r.FCRead), CInt(r.FCWrite)}
                                                 End Function))
            ' For the same data type and PLC type, the holding register area has Bit set and the
            ' coil area does not.
            Assert.True(.TipoDati.FindByIDTipoDatiIDAreaIDTipoPLC(0, 4, 0).Bit)
            Assert.False(.TipoDati.FindByIDTipoDatiIDAreaIDTipoPLC(0, 0, 0).Bit)
            Assert.Equal("Illegal data address", .MainCodes.FindByMainCodeProtocol(2, 0).Errors)
            ' An unknown code makes the lookup return Nothing instead of throwing.
            Assert.Null(.MainCodes.FindByMainCodeProtocol(99, 0))
        End With
        ' GetErrorCode reaches the same message table, and here it returns the text for code 3.
        Assert.Equal("Illegal data value", config.GetErrorCode(0, 3, 0))
        ' Gli ingressi digitali ammettono solo il booleano; le righe arrivano tipizzate, con le relazioni.
        Dim ingressi As DefinitionDS.TipoDatiRow() = config.TipoDatiFindByIDTipoPLCIDTipoArea(0, 1)
        ' Assert.Single also fails if discrete inputs admit more than one data type.
        Assert.Equal("Boolean", Assert.Single(ingressi).ElencoTipoDatiRow.Nome)
        Assert.Equal("Discrete input", ingressi(0).ElencoAreaRow.Nome)
        Assert.Equal(4, config.TipoConnessione.Count)
        ' TipoConnessione is indexed by position, and position 3 holds the row whose ID is 3.
        Assert.Equal(3, config.TipoConnessione(3).ID)
        Assert.Equal("19200", config.Baudrate(4).Nome)
    End Sub

    <Fact>
    Public Sub Configuration_ModuloDatabase()
        ' The database module has its own Configuration with its own tables, so its IDs are
        ' checked separately from the driver's.
        Dim config As New Landador.Database.Risorse.Configuration
        config.Load()
        Assert.Equal("PostgreSQL", config.TipoConnessione.FindByID(5).Nome)
        Assert.Equal("DateTime", config.Definition.ElencoTipoDati.FindByID(8).Nome)
        Assert.NotEqual(0, config.DateTimeFormats.Count)
    End Sub

    <Fact>
    Public Sub Risorse_SegnapostoESatelliteInglese()
        ' The thread's UI culture is saved here and restored in Finally, so tests that run later
        ' on this thread see it unchanged.
        Dim ui As CultureInfo = Thread.CurrentThread.CurrentUICulture
        Try
            ' Senza una lingua scelta le classi seguono la cultura del thread.
            TestiCommon.Culture = Nothing
            TestiComuni.Culture = Nothing
            Thread.CurrentThread.CurrentUICulture = New CultureInfo("it-IT")
            ' ImportAdd is a format string with the row number as {0} and the variable name as
            ' {1}.
            Assert.Equal("Riga 3: aggiunta la variabile Temp", String.Format(TestiCommon.ImportAdd, 3, "Temp"))
            Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US")
            Assert.Equal("Row 3: variable Temp added", String.Format(TestiCommon.ImportAdd, 3, "Temp"))
            Assert.Equal("disconnected", TestiComuni.disconnesso)
            Dim config As New Landador.Risorse.Configuration
            config.Load()
            ' Table names are localized as well: with en-US active, parity row 1 reads Odd.
            Assert.Equal("Odd", config.Parity(1).Nome)
        Finally
            Thread.CurrentThread.CurrentUICulture = ui
        End Try
    End Sub

End Class
