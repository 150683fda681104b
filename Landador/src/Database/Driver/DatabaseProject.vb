Imports Landador.Risorse
Imports Landador.Extensions

Namespace Database.Driver
Public Class DatabaseProject
    Implements IDisposable

    Private ReadOnly mConnessioni As Connessioni
    Public ReadOnly Property Connessioni() As Connessioni
        Get
            Return mConnessioni
        End Get
    End Property

    Private ReadOnly mDictionaryVars As Dictionary(Of Variabile, Mapping.Mapping)
    <Xml.Serialization.XmlIgnore()> Public ReadOnly Property DictionaryVars As Dictionary(Of Variabile, Mapping.Mapping)
        Get
            Return mDictionaryVars
        End Get
    End Property

    Public Sub New()
        mConnessioni = New Connessioni(Me)
        mDictionaryVars = New Dictionary(Of Variabile, Mapping.Mapping)
    End Sub

    ''' <summary>
    ''' Returns the first connection with that name, or Nothing when none matches.
    ''' </summary>
    Public Function GetConnessione(ByVal name As String) As Connessione
        For Each conn In Connessioni
            If (conn.Name = name) Then
                Return conn
            End If
        Next
        Return Nothing
    End Function

    Public Function IsPresent(ByVal name As String) As Boolean
        For Each conn In Connessioni
            If (conn.Name = name) Then Return True
        Next
        Return False
    End Function

    Public Function GetUniqueConnName(ByVal name As String) As String
        If Not IsPresent(name) Then Return name

        'il parametro name è della forma: testo+numero, ad esempio CONN001
        'proviamo ad incrementare il numero
        'se name non è della forma testo+numero o se anche il successivo name è già presente
        'concateniamo "_1" e incrementiamo 1; se anche il successivo name è già presente, incrementiamo di 1 la stringa "_1"
        Dim rgx As New Text.RegularExpressions.Regex("\d+$") 'estraiamo  il numero, ovvero gruppi di cifre poste a termine stringa
        Dim m As Text.RegularExpressions.Match = rgx.Match(name)

        ' Fewer than 6 trailing digits keep CInt within Integer range. Example: CONN001 becomes
        ' CONN002 with its zero padding kept, and CONN999 becomes CONN1000, since the format only
        ' sets a minimum width.
        If (m.Success And m.Length < 6) Then
            '(almeno 1 cifra numerica) AND (ultime cifre presenti sono meno di 6) --> OK trovato numero in name; 
            'ultime cifre presenti sono meno di 6 per evitare loop eccessivi
            Dim strNoNumber As String = name.Substring(0, name.Length - m.Length)
            Dim intNumber As Integer = CInt(m.Value) + 1
            Dim format As New String("0"c, m.Length)
            Do
                If Not IsPresent(strNoNumber & intNumber.ToString(format)) Then Return (strNoNumber & intNumber.ToString(format))
                intNumber += 1
            Loop
        Else
            ' Names with no trailing digits, or with 6 or more, get a suffix: PUMP gives PUMP_1,
            ' then PUMP_2.
            Dim intCounter As Integer = 1 'NOME_1, NOME_2, NOME_3....
            Do
                If Not IsPresent(name & "_" & intCounter) Then Return name & "_" & intCounter
                intCounter += 1
            Loop
        End If

    End Function

#Region " IDisposable Support "
    Private disposedValue As Boolean = False 'rileva chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Removing every connection also empties their devices and variables.
                mConnessioni.RemoveAll()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Dispose.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Sub ConnectAll()
        ' Each connect starts a fresh demo tolerance.
        mSamplesNoLic = 0
        For Each conn As Connessione In mConnessioni
            conn.Connetti()
        Next
    End Sub

    Public Sub DisconnectAll()
        For Each conn As Connessione In mConnessioni
            conn.Disconnetti()
        Next
    End Sub

    Private mSamplesNoLic As Integer
    ''' <summary>
    ''' Demo tolerance without a database licence: calls 1 to 100 return True, and the first of them
    ''' logs DemoMode2 with 100. Call 101 logs DemoMode1 and returns False, as do all later calls.
    ''' At 160 the count drops back to 100, so DemoMode1 is logged again every 60 rejected samples.
    ''' A licensed call resets the count to 0.
    ''' </summary>
    Friend Function IsLicenzaDatabaseOK() As Boolean
        Dim maxSamplesNoLic As Integer = 100
        If (LandadorApplication.LicenzaDatabaseOK) Then
            'licenza ok
            mSamplesNoLic = 0
            Return True
        End If
        'licenza di database non o.k.
        mSamplesNoLic += 1
        If (mSamplesNoLic = 1) Then LandadorApplication.Logger.WriteInfo(TestiDatabase.DemoMode2.FormatWith(maxSamplesNoLic), True)
        If (mSamplesNoLic = maxSamplesNoLic + 1) Then LandadorApplication.Logger.WriteInfo(TestiDatabase.DemoMode1, True)
        If (mSamplesNoLic > maxSamplesNoLic) Then
            If (mSamplesNoLic >= maxSamplesNoLic + 60) Then mSamplesNoLic = maxSamplesNoLic
            Return False
        End If
        Return True 'tolleranza per consentire il salvataggio di un ultimo campionamento
    End Function

    Public Function GetListOfTriggers() As List(Of String)
        Dim TriggerList As New List(Of String)
        ' The first entry is always the "none" choice, and variables of DataType.None are left
        ' out.
        TriggerList.Add(TestiDatabase.Nessuno)
        For Each conn As Connessione In mConnessioni
            For Each dsp As Dispositivo In conn.Dispositivi
                For Each vari As Variabile In dsp.Variabili
                    Select Case vari.TipoDati
                        Case DataType.None
                        Case Else
                            TriggerList.Add(vari.ToString)
                    End Select
                Next
            Next
        Next

        Return TriggerList
    End Function

    Public Function GetTriggerVariable(ByVal varString As String) As Variabile
        'ottiene una variabile dalla sua descrizione "Conn.Dsp.VarId"
        Dim parti() As String = varString.Split("."c)
        ' A name containing a dot splits into more than three parts, so it is never found.
        If parti.Length <> 3 Then Return Nothing
        Dim conn As Connessione = GetConnessione(parti(0))
        If (conn IsNot Nothing) Then
            Dim disp As Dispositivo = conn.GetDispositivo(parti(1))
            If (disp IsNot Nothing) Then Return disp.GetVariabile(parti(2))
        End If
        Return Nothing
    End Function

End Class

''' <summary>
''' Classe che gestisce una collezione di connessioni
''' </summary>
''' <remarks>ogni connessione è indipendente dalle altre e può essere definita
''' con la modalità C/S o Mirror</remarks>
Public Class Connessioni
    Inherits List(Of Connessione)
    Private ReadOnly mProject As DatabaseProject
    Public Sub New(ByVal project As DatabaseProject)
        mProject = project
    End Sub

#Region " Add(), Insert(), Remove() "
    Public Overloads Sub Add(ByVal item As Connessione)
        MyBase.Add(item)
        item.Parent = Me
    End Sub

    Public Overloads Sub Insert(ByVal index As Integer, ByVal item As Connessione)
        MyBase.Insert(index, item)
        item.Parent = Me
    End Sub

    Public Overloads Sub Remove(ByVal item As Connessione)
        ' An item not in this list is ignored and its Parent is left unchanged.
        If Not Me.Contains(item) Then Exit Sub
        'prima occorre rimuovere i dispositivi e le variabili
        For n As Integer = item.Dispositivi.Count - 1 To 0 Step -1
            item.Dispositivi.Remove(item.Dispositivi(n))
        Next
        MyBase.Remove(item)
        item.Parent = Nothing
    End Sub

    Public Overloads Sub RemoveAll()
        For n As Integer = Me.Count - 1 To 0 Step -1
            Me.Remove(Me(n))
        Next
    End Sub
#End Region

#Region " Proprietà "
    Public ReadOnly Property Project() As DatabaseProject
        Get
            Return mProject
        End Get
    End Property

#End Region


End Class
End Namespace
