' Groups a device's variables into one read/write command and keeps the byte buffer sized to match
' its protocol area and length. A command stores variable names (which are serialized) and
' rebuilds the live Variabile list from them in UpdateVariabili. That call must run after the
' names, Tipo and Lunghezza are set and a parent device is attached, because name lookup goes
' through the Dispositivo property. A 30-second timer, restarted by StartTimer, clears the
' variables' InScrittura flags when it expires. The Commands list sets each command's parent
' device as commands are added, inserted or removed.
Imports System.Timers
Namespace Driver
  Public Class Command
    Public Const LunghezzaMax As Integer = 127

    Private ReadOnly mVariabili As List(Of Variabile)
    Private ReadOnly mNomeVariabili As List(Of String)
    Private mSingleVarWrite As Boolean
    Private mWriteOnFirstVar As Boolean
    Private mParent As Dispositivo
    ''' <summary>
    ''' 30000 ms; with no SynchronizingObject set, Elapsed is raised on a thread-pool thread rather
    ''' than the caller's thread.
    ''' </summary>
    Private WithEvents tmrLatenza As New System.Timers.Timer(30000)
    Private ReadOnly Property LandadorApplication() As Landador.LandadorApplication
      Get
        Return Landador.modMain.LandadorApplication
      End Get
    End Property
    Private ReadOnly Property Logger() As Landador.McLog.Log
      Get
        Return Landador.modMain.LandadorApplication.Logger
      End Get
    End Property
    Public Sub CheckVariabili()
      ' Walks backwards so RemoveAt does not shift entries that have not been checked yet.
      For I As Integer = mNomeVariabili.Count - 1 To 0 Step -1
        If Dispositivo.GetVariabile(mNomeVariabili(I)) Is Nothing Then
          mNomeVariabili.RemoveAt(I)
        End If
      Next
    End Sub
    Private mIndirizzo As Integer = 1
    Private mTipo As Integer
    Private mLunghezza As Integer
    Private mBytes() As Byte = New Byte() {}

    Public Sub New()
      mVariabili = New List(Of Variabile)
      mNomeVariabili = New List(Of String)
    End Sub

    Public Sub UpdateVariabili()
      ' Pruning first means every remaining name resolves, so Var below is not Nothing unless
      ' GetVariabile changes between the two calls.
      CheckVariabili()
      mVariabili.Clear()
      Dim Var As Variabile
      For I As Integer = 0 To mNomeVariabili.Count - 1
        Var = Dispositivo.GetVariabile(mNomeVariabili(I))
        mVariabili.Add(Var)
        ' Only the first variable is passed True to SetCommand; all others get False.
        If I = 0 Then
          Var.SetCommand(Me, True)
        Else
          Var.SetCommand(Me, False)
        End If
      Next
      Dim LunghezzaByte As Integer
      ' Registers take two bytes each, e.g. Lunghezza 10 gives 20 bytes; coil counts go through
      ' CeilingModulo and integer division by 8.
      Select Case mTipo
        Case ProtocolArea.OutputCoil, ProtocolArea.InputCoil
          LunghezzaByte = DriverCommon.CeilingModulo(8, Lunghezza) \ 8
        Case ProtocolArea.InputRegister, ProtocolArea.OutputRegister
          LunghezzaByte = Lunghezza * 2
      End Select
      ' If Tipo matches neither case, LunghezzaByte stays 0 and ReDim mBytes(-1) yields an empty
      ' array.
      ReDim mBytes(LunghezzaByte - 1)
    End Sub


    Public Sub StartTimer()
      ' Stopping first makes a repeat call restart the full 30-second countdown instead of leaving
      ' the earlier one running.
      tmrLatenza.Stop()
      tmrLatenza.Start()
    End Sub

    <Xml.Serialization.XmlIgnore()>
    Public Property Dispositivo() As Dispositivo
      Get
        Return mParent
      End Get
      Set(ByVal Value As Dispositivo)
        mParent = Value
      End Set
    End Property
    ''' <summary>
    ''' Returns the live list, so edits by callers take effect only after the next UpdateVariabili.
    ''' </summary>
    Public ReadOnly Property NomeVariabili() As List(Of String)
      Get
        Return mNomeVariabili
      End Get
    End Property
    <Xml.Serialization.XmlIgnore()>
    Public ReadOnly Property Variabili() As List(Of Variabile)
      Get
        Return mVariabili
      End Get
    End Property

    Public ReadOnly Property Name() As String
      Get
        If mNomeVariabili.Count > 0 Then
          Return mNomeVariabili(0)
        Else
          Return String.Empty
        End If
      End Get
    End Property
    Public Property Indirizzo() As Integer
      Get
        Return mIndirizzo
      End Get
      Set(ByVal Value As Integer)
        mIndirizzo = Value
      End Set
    End Property
    ''' <summary>
    ''' Zero-based view of the same field, e.g. Indirizzo 1 reads as IndirizzoBase0 0.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Public Property IndirizzoBase0() As Integer
      Get
        Return mIndirizzo - 1
      End Get
      Set(ByVal Value As Integer)
        mIndirizzo = Value + 1
      End Set
    End Property
    Public Property Tipo() As Integer
      Get
        Return mTipo
      End Get
      Set(ByVal Value As Integer)
        mTipo = Value
      End Set
    End Property
    Public ReadOnly Property TipoToString() As String
      Get
        Return strTipo(Tipo)
      End Get
    End Property
    Public Property Lunghezza() As Integer
      Get
        Return mLunghezza
      End Get
      Set(ByVal Value As Integer)
        mLunghezza = Value
      End Set
    End Property
    Public Property SingleVarWrite() As Boolean
      Get
        Return mSingleVarWrite
      End Get
      Set(ByVal Value As Boolean)
        mSingleVarWrite = Value
      End Set
    End Property
    Public Property WriteOnFirstVar() As Boolean
      Get
        Return mWriteOnFirstVar
      End Get
      Set(ByVal Value As Boolean)
        mWriteOnFirstVar = Value
      End Set
    End Property
    <Xml.Serialization.XmlIgnore()>
    Public Property Bytes() As Byte()
      Get
        Return mBytes
      End Get
      Set(ByVal Value As Byte())

        mBytes = Value
      End Set
    End Property

    Private Sub tmrLatenza_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrLatenza.Elapsed
      ' AutoReset is left at its default, so stopping here makes each StartTimer produce one
      ' expiry.
      tmrLatenza.Stop()
      For Each Var As Variabile In Variabili
        Var.InScrittura = False
      Next
    End Sub

#Region "Funzione stringa Tipo Data"
    Protected Function strTipo(ByVal tipo As Integer) As String
      Try
        ' Any exception during the lookup chain is swallowed and reported as "Type Error".
        Return LandadorApplication.Config.Definition.ElencoArea.FindByID(tipo).Nome
      Catch ex As Exception
        Return "Type Error"
      End Try
    End Function
#End Region
  End Class

  Public Class Commands
    Inherits List(Of Command)
    Private ReadOnly mDispositivo As Dispositivo
    Public Sub New(ByVal disp As Dispositivo)
      mDispositivo = disp
    End Sub

    ''' <summary>
    ''' Shadows only hides the base member: calls made through a List(Of Command) reference skip the
    ''' parent assignment.
    ''' </summary>
    Public Shadows Sub Add(ByVal item As Command)
      MyBase.Add(item)
      item.Dispositivo = mDispositivo
    End Sub

    Public Shadows Sub Insert(ByVal index As Integer, ByVal item As Command)
      MyBase.Insert(index, item)
      item.Dispositivo = mDispositivo
    End Sub

    Public Shadows Sub Remove(ByVal item As Command)
      ' The parent link is cleared only for commands actually held by this list.
      If [Contains](item) Then
        item.Dispositivo = Nothing
        MyBase.Remove(item)
      End If
    End Sub
  End Class

End Namespace
