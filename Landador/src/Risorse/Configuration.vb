Imports System.IO

Namespace Risorse
''' <summary>
''' Tabelle di configurazione del driver Modbus (LandadorApplication.Config): le stesse tabelle e
''' ricerche della configurazione del modulo database, caricate con i dati di questa parte
''' (tipi di connessione del driver, tipi di dato e aree Modbus, testi delle eccezioni).
''' </summary>
Public Class Configuration
    Inherits Database.Risorse.Configuration

    ''' <summary>
    ''' Legge l'XML incorporato nel programma; ConstantLoc nella lingua dell'interfaccia corrente.
    ''' </summary>
    Public Shadows Sub Load()
        readXml(Constants, Res.Constant)
        readXml(ConstantsLoc, Res.ConstantLoc)
        readXml(Definition, Res.Definition)
    End Sub

    Private Shared Sub readXml(ByVal ds As DataSet, ByVal xml As String)
        ' Cleared first, so a reload replaces the rows instead of adding to them.
        ds.Clear()
        Using reader As New StringReader(xml)
            ds.ReadXml(reader)
        End Using
    End Sub
End Class
End Namespace
