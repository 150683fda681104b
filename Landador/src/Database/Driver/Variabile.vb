' Models a database variable owned by a device (Dispositivo), a list that keeps each item's parent
' in step with its membership, and a comparer that sorts variables by a selectable key. Outside
' code writes values through the Friend Value setter. That setter accepts data only while the
' owning device is connected, then notifies the device and raises VarChanged. The event is
' marshalled through the device's Target with BeginInvoke when a Target is set. Changing TipoDati
' resets the value to a zero of the matching type, and UpdateDatabase pushes the variable back
' through the device's connection only after a chain of state checks.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization
Imports Landador.Data
Imports Landador.Extensions
Imports Landador.McLog
Imports Landador.Utils

Namespace Database.Driver
    Friend Class ComparaVariabile
        Implements IComparer(Of Variabile)
        Public Enum TipoComparazione
            Name
            TipoDati
            Description
            DeviceName
            Lunghezza
        End Enum

        ''' <summary>
        ''' Shared instance, so its sort key and direction are shared by every caller that uses
        ''' Default.
        ''' </summary>
        Public Shared ReadOnly [Default] As New ComparaVariabile
        Private mAscendente As Boolean = True
        Private mTipoOrdinamento As TipoComparazione = TipoComparazione.Name

        ''' <summary>
        ''' Choosing the current key again flips the direction, while choosing a new key keeps the
        ''' current direction. For example, sorting by Name ascending and then calling
        ''' OrdinaPer(Name) gives Name descending, and a following OrdinaPer(Description) gives
        ''' Description still descending.
        ''' </summary>
        Public Sub OrdinaPer(tipoOrd As TipoComparazione)
            If mTipoOrdinamento = tipoOrd Then
                mAscendente = Not mAscendente
                Return
            End If
            mTipoOrdinamento = tipoOrd
        End Sub


        Public Function Compare(first As Variabile, second As Variabile) As Integer Implements IComparer(Of Variabile).Compare
            Dim ris As Integer
            Select Case mTipoOrdinamento
                Case TipoComparazione.Name
                    ris = first.Name.CompareTo(second.Name)
                Case TipoComparazione.Description
                    ' Variables with an empty description come before those with one. These early
                    ' returns skip the negation at the end, so that placement is the same in both
                    ' directions.
                    If first.Description.IsEmptyOrWhiteSpace AndAlso second.Description.IsEmptyOrWhiteSpace Then Return 0
                    If first.Description.IsNotEmptyOrWhiteSpace AndAlso second.Description.IsEmptyOrWhiteSpace Then Return 1
                    If first.Description.IsEmptyOrWhiteSpace AndAlso second.Description.IsNotEmptyOrWhiteSpace Then Return -1
                    ris = first.Description.CompareTo(second.Description)
                Case TipoComparazione.TipoDati
                    ris = first.TipoDati.CompareTo(second.TipoDati)
                Case TipoComparazione.DeviceName
                    ' If either variable has no device, ris stays 0 and the two are treated as
                    ' equal.
                    If Not first.Dispositivo Is Nothing AndAlso Not second.Dispositivo Is Nothing Then
                        ris = first.Dispositivo.Name.CompareTo(second.Dispositivo.Name)
                    End If
                Case TipoComparazione.Lunghezza
            End Select
            ' Descending order is obtained by negating the ascending result.
            If mAscendente Then Return ris
            Return -ris
        End Function

    End Class

    <XmlType("DatabaseVariabile")>
    Public Class Variabile
        Public Const LengthMin As Integer = 1
        Public Const LengthMax As Integer = 1024
        Public Const TimestampName As String = "Timestamp"
        Public Const IDName As String = "ID"
        Private mName As String
        Private mDescription As String
        Private mParent As Dispositivo
        Private mTipoDati As Integer
        Private mLength As Integer
        Private mValue As Object
        Private mStato As StatoEnum


        Private ReadOnly Property LandadorApplication As IDatabaseApplication
            Get
                Return modMain.LandadorApplication
            End Get
        End Property

        Public ReadOnly Property Logger As Log
            Get
                Return LandadorApplication.Logger
            End Get
        End Property

        ''' <summary>
        ''' Copies the variable by serializing it to XML in memory and reading it back. The
        ''' XmlIgnore members (Value, Status, Parent) and the read-only Dispositivo are not written,
        ''' so the clone has no parent. Its value is the zero that the TipoDati setter assigns while
        ''' it is read back.
        ''' </summary>
        Public Function DeepClone() As Variabile
            Dim stream As New MemoryStream
            Dim serializer As XmlSerializer
            serializer = New XmlSerializer(Me.GetType())
            serializer.Serialize(stream, Me)
            stream.Position = 0
            Return serializer.Deserialize(stream)
        End Function

        Public Event VarChanged(sender As Object, e As EventArgs)

        ''' <summary>
        ''' VarChangedEvent is the delegate behind VarChanged. With no Target or no handlers the
        ''' event is raised synchronously; otherwise the handlers are queued asynchronously through
        ''' Target.BeginInvoke. mParent must not be Nothing here.
        ''' </summary>
        Friend Sub OnVarChanged()
            Dim newEvt As New EventArgs()
            If mParent.Target Is Nothing OrElse VarChangedEvent Is Nothing Then
                RaiseEvent VarChanged(Me, newEvt)
            Else
                mParent.Target.BeginInvoke(VarChangedEvent, New Object() {Me, newEvt})
            End If
        End Sub

        <XmlIgnore> Property Value As Object
            Get
                Return mValue
            End Get
            Friend Set(value As Object)
                ' Writes are dropped unless the device is connected. Each accepted write marks the
                ' variable Connesso, then notifies the device before raising the variable's own
                ' event.
                If Dispositivo Is Nothing OrElse Dispositivo.Status <> StatoEnum.Connesso Then Return
                mValue = value
                mStato = StatoEnum.Connesso
                If mParent Is Nothing Then Return
                mParent.OnVarChanged()
                OnVarChanged()
            End Set
        End Property


        Public ReadOnly Property ValueToString As String
            Get
                Return Converter.AllToString(mValue)
            End Get
        End Property

        <XmlIgnore> Public Property Status As StatoEnum
            Get
                Return mStato
            End Get
            Set(value As StatoEnum)
                mStato = value
            End Set
        End Property

        <XmlIgnore>
        Friend ReadOnly Property NonConnesso As Boolean
            Get
                Return Status <> StatoEnum.Connesso
            End Get
        End Property

        Public Sub UpdateDatabase()
            ' Every condition must hold before the write-back: the driver is started, and the
            ' device exists, allows bidirectional updates, is active, and has an enabled,
            ' connected connection.
            If Not LandadorApplication.DriverAvviato Then Return
            If Dispositivo Is Nothing Then Return
            If Not Dispositivo.BidirectionalUpdate Then Return
            If Not Dispositivo.Attivo Then Return
            If Not Dispositivo.Connessione.Enabled Then Return
            If Dispositivo.Connessione.Status <> StatoEnum.Connesso Then Return
            mParent.Connessione.UpdateFirstRow(Dispositivo, Me)
        End Sub


        Public Property TipoDati As Integer
            Get
                Return mTipoDati
            End Get
            Set(value As Integer)
                mTipoDati = value
                valoreIniziale()
            End Set
        End Property

        Public Property Length As Integer
            Get
                Return mLength
            End Get
            Set(value As Integer)
                ' Only the lower bound is applied here, so a Length of 0 or -5 is stored as 1.
                If value < LengthMin Then value = LengthMin
                mLength = value
            End Set
        End Property

        Public ReadOnly Property LengthToString As String
            Get
                ' A length is shown only for string variables; every other type displays an empty
                ' string.
                Select Case mTipoDati
                    Case DatabaseDataType.STRING
                        Return mLength.ToString
                End Select
                Return String.Empty
            End Get
        End Property


        Public ReadOnly Property Dispositivo() As Dispositivo
            Get
                Return mParent
            End Get
        End Property

        ''' <summary>
        ''' Typed as Object, but only a Dispositivo or Nothing is accepted; any other type throws.
        ''' </summary>
        <XmlIgnore> Public Property Parent() As Object
            Get
                Return mParent
            End Get
            Set(ByVal value As Object)
                If value Is Nothing Then mParent = Nothing : Return
                If TypeOf (value) Is Dispositivo Then mParent = value : Return
                Throw New Exception("Bad parent Object type")
            End Set
        End Property

        Public Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal value As String)
                mName = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return mDescription
            End Get
            Set(ByVal value As String)
                mDescription = value
            End Set
        End Property

        ''' <summary>
        ''' Returns -1 when the variable is detached; otherwise it returns the variable's position
        ''' in its device's Variabili list.
        ''' </summary>
        Public ReadOnly Property Index() As Integer
            Get
                If Me.Dispositivo Is Nothing Then Return -1
                Return Me.Dispositivo.Variabili.IndexOf(Me)
            End Get
        End Property


        Friend ReadOnly Property TipoDatiToString() As String
            Get
                Return Config.Definition.ElencoTipoDati.FindByID(mTipoDati).Nome
            End Get
        End Property

        ''' <summary>
        ''' Length starts at 64. The type code stays 0 and the value stays Nothing until TipoDati is
        ''' assigned.
        ''' </summary>
        Public Sub New()
            mLength = 64
        End Sub


        Private Sub valoreIniziale()
            ' Codes that are not DatabaseDataType members are replaced by INT32, so assigning 999
            ' leaves TipoDati as INT32 with the Integer value 0.
            If Not [Enum].IsDefined(GetType(DatabaseDataType), mTipoDati) Then
                mTipoDati = DatabaseDataType.INT32
            End If
            Select Case CType(mTipoDati, DatabaseDataType)
                Case DatabaseDataType.BOOLEAN
                    mValue = False
                Case DatabaseDataType.BYTE
                    mValue = CType(0, Byte)
                Case DatabaseDataType.INT16
                    mValue = CType(0, Int16)
                Case DatabaseDataType.INT32
                    mValue = 0
                Case DatabaseDataType.INT64
                    mValue = CType(0, Int64)
                Case DatabaseDataType.SINGLE
                    mValue = CType(0, Single)
                Case DatabaseDataType.DOUBLE
                    mValue = CType(0, Double)
                ' STRING and any other defined type not listed above start as an empty string.
                Case Else
                    mValue = String.Empty
            End Select
        End Sub

        ''' <summary>
        ''' Builds a qualified name such as "Conn1.Dev1.Temp", dropping the prefixes that are
        ''' missing. Because it is declared Overloads rather than Overrides, calls made through an
        ''' Object reference use the base ToString instead.
        ''' </summary>
        Public Overloads Function ToString() As String
            Dim s As String = mName
            If Me.Dispositivo Is Nothing Then Return s

            s = Me.Dispositivo.Name & "." & s

            If Me.Dispositivo.Connessione Is Nothing Then Return s
            Return Me.Dispositivo.Connessione.Name & "." & s
        End Function
    End Class

    ''' <summary>
    ''' Each item's Parent is set to the owner passed to the constructor.
    ''' </summary>
    Public Class Variabili
        Inherits List(Of Variabile)
        Private mParent As Object
        Public Sub New(ByVal parent As Object)
            mParent = parent
        End Sub

        Public Overloads Sub Add(ByVal item As Variabile)
            MyBase.Add(item)
            item.Parent = mParent
        End Sub

        Public Overloads Sub Insert(ByVal index As Integer, ByVal item As Variabile)
            MyBase.Insert(index, item)
            item.Parent = mParent
        End Sub

        Public Overloads Sub Remove(ByVal item As Variabile)
            ' Items not in the list are ignored. Parent is cleared before the item is removed.
            If Not Me.Contains(item) Then Return
            item.Parent = Nothing
            MyBase.Remove(item)
        End Sub

        ''' <summary>
        ''' Indexes outside the list are ignored. Removal goes through Remove so that the item's
        ''' Parent is cleared.
        ''' </summary>
        Public Shadows Sub RemoveAt(ByVal i As Integer)
            If i < 0 OrElse i >= Count Then Return
            Me.Remove(Item(i))
        End Sub

        Public Overloads Sub Clear()
            ' The loop runs Count + 1 times, each pass removing the head item; the last pass finds
            ' the list empty and RemoveAt ignores it.
            For i As Integer = 0 To Count
                RemoveAt(0)
            Next
        End Sub

        ''' <summary>
        ''' Returns the first variable whose name matches, or Nothing when none does.
        ''' </summary>
        Public Function GetFromName(ByVal name As String) As Variabile
            For Each v As Variabile In Me
                If v.Name = name Then Return v
            Next
            Return Nothing
        End Function

    End Class

End Namespace
