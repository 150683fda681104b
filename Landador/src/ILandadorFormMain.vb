''' <summary>
''' Lists what the main window offers to others: stopping, refreshing its texts and date format, and
''' giving access to its log control.
''' </summary>
Public Interface ILandadorFormMain
	Sub StopRunning()
	Sub SetText()
	ReadOnly Property LogControl As Landador.McLog.ILogControl
       Sub UpdateDateTimeFormat()
End Interface
