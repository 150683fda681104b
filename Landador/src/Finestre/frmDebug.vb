' A debug window that changes the values of one device's variables through buttons. Each handler
' picks variables by index in the device's ordered list and writes a new value with WriteValue,
' either one more than the current value or a fixed number.
Imports Landador.Driver
Namespace Finestre
Friend Class frmDebug
	Private mLandadorApplication As Landador.LandadorApplication
	Private mDispositivo As Dispositivo

	Public Sub New(ByVal ma As LandadorApplication)
		' Chiamata richiesta da Progettazione finestre.
		InitializeComponent()
		' Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent()
		mLandadorApplication = ma
		' The device is chosen once, in the constructor: the first device of the first connection.
		' Every button acts on it.
		mDispositivo = mLandadorApplication.Progetto.Connessioni(0).Dispositivi(0)
	End Sub

	Private Sub incrementaVar(ByVal index As Integer)
		With mDispositivo.VariabiliOrdinate(index)
			' The current value is converted with CInt and written back plus one, so 4 becomes 5.
			.WriteValue(CInt(.Value) + 1)
		End With
	End Sub

	Private Sub setVar(ByVal index As Integer, ByVal value As Object)
		mDispositivo.VariabiliOrdinate(index).WriteValue(value)
	End Sub

	Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
		Me.Close()
	End Sub

	Private Sub btnAdd1_2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd1_2.Click
		incrementaVar(0)
		incrementaVar(1)
	End Sub

	Private Sub btnAdd1_3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd1_3.Click
		incrementaVar(0)
		incrementaVar(2)
	End Sub

	Private Sub btnAdd1_10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd1_10.Click
		Dim i As Integer
		' The loop runs over indexes 0 to Variabili.Count - 1.
		For i = 0 To mDispositivo.Variabili.Count - 1
			incrementaVar(i)
		Next
	End Sub

	Private Sub btnResetAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetAll.Click
		Dim i As Integer
		For i = 0 To mDispositivo.Variabili.Count - 1
			setVar(i, 0)
		Next
	End Sub

	Private Sub btnSet1234_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSet1234.Click
		Dim i As Integer
		For i = 0 To mDispositivo.Variabili.Count - 1
			' Each variable gets its index plus one, so the values are 1, 2, 3 and so on.
			setVar(i, i + 1)
		Next
	End Sub
End Class
End Namespace
