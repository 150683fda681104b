' Models one tag of a device: its area (Tipo), address, data type, bit, length, scaling, current
' value and status, and it is serialized to XML with the project. Reads come in through the Status
' setter and Value: the setter forwards the matching quality to LandadorApplicationOpc.UpdateTag,
' stamps or clears the last read time, raises Updated and tells the parent device through
' OnVarChanged. Writes go the other way. WriteValue unscales the value, encodes it as bytes for
' the data type, applies the device's swap options, reverses the bytes and raises the Scrivi flag.
' Setting InScrittura to True then claims the write and clears Scrivi, and setting it back to
' False drops the buffered bytes. Changing TipoDati, Datatype or Length resets the value to a
' typed zero through valoreIniziale.
Option Strict On
Option Explicit On
Imports System.Xml.Serialization
Imports System.IO
Imports Landador.Utils
Imports Landador.Database
Imports System.Text
Imports Landador.Extensions
Imports Landador.ModbusSlaveUI

Namespace Driver
    Public Class Variabile
        Implements Landador.Driver.IVariable

        ''' <summary>
        ''' Bounds for a refresh time in milliseconds. 604800000 ms is 7 days.
        ''' </summary>
        Public Const RefreshTimeMin As Integer = 0
        Public Const RefreshTimeMax As Integer = 604800000
        ''' <summary>
        ''' Upper clamp for Length, enforced in the Length setter. For strings this is a byte count.
        ''' </summary>
        Public Const LengthMax As Integer = 240


#Region "Private var"
        Private mName As String
        Private mDescription As String
        ''' <summary>
        ''' The Disconnesso branch of the Status setter only reports to OPC when this is greater
        ''' than 0.
        ''' </summary>
        Private mHandle As Integer
        Private mAttivo As Boolean
        Private mParent As Dispositivo
        Private mIsBeginCommand As Boolean
        Private mCommand As Command = Nothing
        Private mIndirizzo As Integer
        Private mTipo As Integer
        Private mTipoDati As Integer
        Private mByteOffset As Integer
        Private mSoloInScrittura As Boolean
        Private mRefreshTime As Integer
        Private mValore As Object
        Private mScrivi As Boolean
        Private mInScrittura As Boolean
        Private mBytesToWrite() As Byte
        Private mValueToWrite As Object
        Private mSottoscritta As Boolean
        ''' <summary>
        ''' Set to Nothing (Date.MinValue) whenever the status is not Connesso. MsTrascorsi and
        ''' LastReadTimeToString read that value as "never read".
        ''' </summary>
        Private mLastReadTime As DateTime
        Private mStato As StatoEnum
        ''' <summary>
        ''' True means the tag should be read again. The Status setter and Refresh both set it, and
        ''' ToUpdate exposes it.
        ''' </summary>
        Private mToUpdate As Boolean
        Private mBit As Integer
        Private mLength As Integer
        Private mRegisterValue As Short
        Private mReadModifyWrite As Boolean
        Private mScaling As Scaling
        Protected mDynamic As Boolean
#End Region

#Region "COSTRUTTORE"
        ''' <summary>
        ''' mTipoDati starts at 0 and valoreIniziale is not called here, so the value stays Nothing
        ''' until a data type or length is assigned. XmlSerializer uses this constructor and then
        ''' calls those setters.
        ''' </summary>
        Public Sub New()

            ' A new tag starts as needing a read.
            mToUpdate = True
            mLength = 24

            mReadModifyWrite = False
            ' Scaling keeps a reference back to this tag. ScalingXML re-attaches it after
            ' deserialization.
            mScaling = New Scaling(Me)

        End Sub

#End Region

#Region "PROPRIETA'"

#Region " EVENT - RICHIEDE AGGIORNAMENTO OGGETTI "

        ''' <summary>
        ''' Both helpers read the global application on every call, so the configuration and logger
        ''' must exist before any member that uses them runs.
        ''' </summary>
        Private ReadOnly Property LandadorApplication As Landador.LandadorApplication
            Get
                Return Landador.modMain.LandadorApplication
            End Get
        End Property
        Private ReadOnly Property Logger As Landador.McLog.Log
            Get
                Return Landador.modMain.LandadorApplication.Logger
            End Get
        End Property
        Public Event Updated(ByVal sender As Object, ByVal e As EventArgs) Implements IVariable.Updated
        ''' <summary>
        ''' Subscribers are notified first, then the parent device, if there is one.
        ''' </summary>
        Friend Sub OnUpdated()
            RaiseEvent Updated(Me, EventArgs.Empty)
            mParent?.OnVarChanged()
        End Sub


#End Region

        <XmlIgnore()>
        Public Property Status() As StatoEnum
            Get
                Return mStato
            End Get
            Friend Set(ByVal value As StatoEnum)
                Try
                    If value = StatoEnum.Connesso Then
                        mLastReadTime = Date.Now
                        mToUpdate = False
                    Else
                        mLastReadTime = Nothing
                        mToUpdate = True
                    End If

                    Select Case value
                        Case StatoEnum.Connesso
                            Landador.LandadorApplicationOpc.UpdateTag(Me, Quality.Good)
                        ' Nothing is sent to OPC for a Disconnesso tag that has no device or has
                        ' no positive handle.
                        Case StatoEnum.Disconnesso
                            'aggiorna lo stato solo qualora ti un tag del protocollo e non dinamico
                            If Me.Dispositivo IsNot Nothing Then
                                If mHandle > 0 Then
                                    Landador.LandadorApplicationOpc.UpdateTag(Me, Quality.NotConnected)
                                End If
                            End If
                        Case StatoEnum.Errore
                            Landador.LandadorApplicationOpc.UpdateTag(Me, Quality.Bad)
                        Case StatoEnum.Indefinito
                            Landador.LandadorApplicationOpc.UpdateTag(Me, Quality.Bad)
                        Case StatoEnum.LastKnowValue
                            Landador.LandadorApplicationOpc.UpdateTag(Me, Quality.LastKnownValue)
                    End Select

                    ' The field is assigned after the OPC update. If UpdateTag throws, the catch
                    ' below logs the error and mStato keeps its old value.
                    mStato = value
                    OnUpdated()

                    'azzera gli stati della variabile
                    If value <> StatoEnum.Connesso Then
                        mScrivi = False
                        mInScrittura = False
                        mReadModifyWrite = False
                    End If
                Catch ex As Exception
                    Logger.WriteException(ex.ToString, True)
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Refreshes the timestamp without changing the status or touching OPC quality.
        ''' </summary>
        Friend Sub SetLastReadTime()
            mLastReadTime = Date.Now
            OnUpdated()
        End Sub

        ''' <summary>
        ''' Date.MinValue is the same as Nothing for a Date, so MsTrascorsi reports its 3600000 cap
        ''' and LastReadTimeToString shows "????????".
        ''' </summary>
        Friend Sub Refresh()
            mLastReadTime = Date.MinValue
            mToUpdate = True
        End Sub

        Friend ReadOnly Property ToUpdate As Boolean
            Get
                Return mToUpdate
            End Get
        End Property

        ''' <summary>
        ''' Copies the tag by an XML round trip, so only serialized members carry over. XmlIgnore
        ''' members such as Parent, Status, Value and the write buffers do not, and the clone has no
        ''' device. A disabled scaling is written as nothing and comes back as a fresh Scaling.
        ''' </summary>
        Public Function DeepClone() As Variabile
            Dim stream As New MemoryStream
            Dim formatter As New XmlSerializer(Me.GetType())
            formatter.Serialize(stream, Me)

            stream.Position = 0
            Return DirectCast(formatter.Deserialize(stream), Variabile)
        End Function

        '''<summary>
        '''PRoprietà che identifica la variabile in maniera univoca, composta da Stazione/Dispositivo.NomeVariabile
        '''</summary>
        Friend ReadOnly Property ItemID() As String
            Get
                ' Needs both a device and its connection, otherwise it returns an empty string.
                ' Example: connection "Line1", device "Plc2", tag "Temp" gives "Line1.Plc2.Temp".
                If Me.Dispositivo Is Nothing Then
                    Return String.Empty
                Else
                    If Me.Dispositivo.Connessione Is Nothing Then
                        Return String.Empty
                    Else
                        Return Me.Dispositivo.Connessione.Name & "." & Me.Dispositivo.Name & "." & Name
                    End If
                End If
            End Get
        End Property

        'Scaling
        Public ReadOnly Property Scaling As Scaling
            Get
                Return mScaling
            End Get
        End Property

        <XmlElement(ElementName:="Scaling")>
        Public Property ScalingXML As Scaling
            Get
                ' A disabled scaling returns Nothing, so the Scaling element is left out of the
                ' XML. The read-only Scaling property is not serialized.
                If mScaling.Enabled Then
                    Return mScaling
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As Scaling)
                ' A missing element still leaves a usable Scaling. A deserialized one is
                ' re-parented because it does not know its owner.
                If value Is Nothing Then
                    mScaling = New Scaling(Me)
                Else
                    mScaling = value
                    mScaling.Parent = Me
                End If
            End Set
        End Property


        Public ReadOnly Property IsScaling() As Boolean
            Get
                Return mScaling.Enabled
            End Get
        End Property


        ''' <summary>
        ''' indica se il tag può essere scalato
        ''' </summary>
        Friend ReadOnly Property IsScalable() As Boolean
            Get
                ' Boolean, string and BCD tags cannot be scaled. Every other data type id can.
                Select Case mTipoDati
                    Case ProtocolDataType.TYPE_BOOLEAN
                        Return False
                    Case ProtocolDataType.TYPE_STRING
                        Return False
                    Case ProtocolDataType.TYPE_BCD
                        Return False
                    Case Else
                        Return True
                End Select
            End Get

        End Property

        Public Property RefreshTime() As Integer
            Get
                Return mRefreshTime
            End Get
            Set(value As Integer)
                mRefreshTime = value
            End Set
        End Property
        Public ReadOnly Property CurrentRefreshTime() As Integer
            Get
                ' When the device enables its own refresh time, that value wins over the tag's
                ' mRefreshTime.
                If Me.Dispositivo Is Nothing Then
                    Return mRefreshTime
                Else
                    If Me.Dispositivo.EnableRefreshTime Then
                        Return Me.Dispositivo.RefreshTime
                    Else
                        Return mRefreshTime
                    End If
                End If
            End Get
        End Property


        <XmlIgnore()>
        Friend Property Value As Object
            Set(ByVal value As Object)
                ' Stores the scaled form of a raw value. WriteValue goes the opposite way through
                ' GetRowValue.
                mValore = mScaling.GetScaledValue(value)
            End Set

            Get
                Return mValore
            End Get
        End Property
        Public ReadOnly Property ValueToString() As String
            Get
                Return Landador.Utils.Converter.AllToString(mValore)
            End Get
        End Property


        ''' <summary>
        ''' Segnale di scrittura abilitato
        ''' </summary>
        <XmlIgnore()>
        Public ReadOnly Property Scrivi() As Boolean
            Get
                Return mScrivi
            End Get
        End Property

        ''' <summary>
        ''' Impegna la variabile ad una scrittura, bloccando altre richieste di scrittura
        ''' </summary>
        <XmlIgnore()>
        Public Overridable Property InScrittura() As Boolean
            Get
                Return mInScrittura
            End Get
            Set(ByVal value As Boolean)
                ' Setting this always clears Scrivi, whether a write is being claimed or released.
                ' Releasing it also drops the pending value and bytes.
                mInScrittura = value
                mScrivi = False
                If Not value Then
                    mValueToWrite = Nothing
                    mBytesToWrite = Nothing
                End If
            End Set
        End Property

        <XmlIgnore()>
        Public ReadOnly Property BytesToWrite As Byte()
            Get
                Return mBytesToWrite
            End Get
        End Property

        Public ReadOnly Property ValueToWrite As Object
            Get
                Return mValueToWrite
            End Get
        End Property


        ''' <summary>
        '''Impostare il nuovo valore della variable su PLC. In caso di errore restuisce la cause di tipo string
        ''' </summary>
        ''' <param name="value">Valore da scrivere</param>
        ''' <returns>Indica l'inizio della scrittura</returns>
        Friend Function WriteValue(ByRef value As Object) As Boolean Implements IVariable.WriteValue
            ' On success the method fills mValueToWrite and mBytesToWrite, sets Scrivi and returns
            ' True. Any non-empty cause logs the error and returns False.
            Dim cause As String = String.Empty
            Dim scritturaScalata As Object = Nothing

            ' In simulation every area takes a value, as the variables grid offers.
            If Not IsWritable AndAlso Not Me.Dispositivo.Connessione.IsSimulation Then
                cause = Risorse.TestiApp.VaribileNonScrivibile.FormatWith(Name)
            End If


            Try
                ' Converts the scaled value back to a raw value. Errors from scaling become the
                ' cause.
                scritturaScalata = mScaling.GetRowValue(value)
            Catch ex As Exception
                cause = ex.Message
            End Try

            If cause.IsEmptyOrWhiteSpace Then

                Try

                    ' Each conversion throws on values that do not fit the type. Example: 40000
                    ' into TYPE_INT overflows CShort, and the catch turns that into OPC_E_RANGE.
                    Select Case CType(TipoDati, ProtocolDataType)

                        Case ProtocolDataType.TYPE_BOOLEAN
                            mValueToWrite = CBool(scritturaScalata)
                            ' BitConverter gives 1 byte for a Boolean, 2 for 16-bit types, 4 for
                            ' 32-bit and Single, and 8 for 64-bit and Double.
                            mBytesToWrite = BitConverter.GetBytes(CBool(scritturaScalata))

                        Case ProtocolDataType.TYPE_INT
                            mValueToWrite = CShort(scritturaScalata)
                            ' On a little-endian host 1234 becomes {&HD2, &H04}. The final
                            ' Array.Reverse turns it into {&H04, &HD2}, most significant byte
                            ' first.
                            mBytesToWrite = BitConverter.GetBytes(CShort(scritturaScalata))
                        Case ProtocolDataType.TYPE_UINT
                            mValueToWrite = CUShort(scritturaScalata)
                            mBytesToWrite = BitConverter.GetBytes(CUShort(scritturaScalata))

                        Case ProtocolDataType.TYPE_BCD
                            mValueToWrite = CInt(scritturaScalata)
                            mBytesToWrite = DriverCommon.Integer2BCD(CInt(scritturaScalata))

                        Case ProtocolDataType.TYPE_LONG
                            mValueToWrite = CInt(scritturaScalata)
                            mBytesToWrite = BitConverter.GetBytes(CInt(scritturaScalata))
                        Case ProtocolDataType.TYPE_ULONG
                            mValueToWrite = CUInt(scritturaScalata)
                            mBytesToWrite = BitConverter.GetBytes(CUInt(scritturaScalata))

                        Case ProtocolDataType.TYPE_ULONG64
                            mValueToWrite = CULng(scritturaScalata)
                            mBytesToWrite = BitConverter.GetBytes(CULng(scritturaScalata))
                        Case ProtocolDataType.TYPE_LONG64
                            mValueToWrite = CLng(scritturaScalata)
                            mBytesToWrite = BitConverter.GetBytes(CLng(scritturaScalata))


                        Case ProtocolDataType.TYPE_REAL
                            mValueToWrite = CSng(scritturaScalata)
                            mBytesToWrite = BitConverter.GetBytes(CSng(scritturaScalata))

                        Case ProtocolDataType.TYPE_UMESUREMENT
                            mValueToWrite = CSng(scritturaScalata)
                            mBytesToWrite = Converter.UnsignedMesurementToBytes(CSng(scritturaScalata))
                        Case ProtocolDataType.TYPE_SMESUREMENT
                            mValueToWrite = CSng(scritturaScalata)
                            mBytesToWrite = Converter.SignedMesurementToBytes(CSng(scritturaScalata))


                        Case ProtocolDataType.TYPE_DOUBLE
                            mValueToWrite = CDbl(scritturaScalata)
                            mBytesToWrite = BitConverter.GetBytes(CDbl(scritturaScalata))

                        Case ProtocolDataType.TYPE_STRING
                            Dim stringaDaScrivere As String

                            stringaDaScrivere = CStr(scritturaScalata)
                            ' Text longer than Length is cut to Length characters.
                            If stringaDaScrivere.Length > mLength Then
                                stringaDaScrivere = stringaDaScrivere.Substring(0, mLength)
                            End If

                            mValueToWrite = stringaDaScrivere

                            ' The buffer is always Length bytes and zero-filled, so shorter text
                            ' is padded with zeros.
                            Dim scritturaStringa() As Byte = New Byte(mLength - 1) {}

                            ' ASCII encoding writes one byte per character in the range 0 to 127.
                            ' Other characters become '?'.
                            Array.Copy(Encoding.ASCII.GetBytes(stringaDaScrivere), 0, scritturaStringa, 0, stringaDaScrivere.Length)

                            ' This reverse and the common reverse below cancel out, so with no
                            ' swaps the text stays in reading order. Example: "AB" with Length 4
                            ' becomes {41,42,0,0}, then {0,0,42,41}, then {41,42,0,0} again.
                            Array.Reverse(scritturaStringa)
                            mBytesToWrite = scritturaStringa

                        Case Else
                            cause = "Bad Data Type"

                    End Select

                    ' In simulation nothing is sent. The raw value goes back through the Value
                    ' setter, which scales it again, the tag is marked connected, and the method
                    ' returns before Scrivi is raised.
                    If Me.Dispositivo.Connessione.IsSimulation Then

                        Me.Value = mValueToWrite

                        Status = StatoEnum.Connesso
                        Return True
                    End If


                    '-----------------------------------------------------------------------------
                    'gestisce scambio swapbyte, swapword  - alpha 0.0.0.49
                    '-----------------------------------------------------------------------------
                    If Me.Dispositivo.SwapByte Then
                        DriverCommon.SwapByte(mBytesToWrite)
                    End If
                    If Me.Dispositivo.SwapWord Then
                        DriverCommon.SwapWord(mBytesToWrite)
                    End If
                    If Me.Dispositivo.SwapDword Then
                        DriverCommon.SwapDword(mBytesToWrite)
                    End If


                    'inverte i byte per scrivere nel giusto ordine
                    Array.Reverse(mBytesToWrite)

                Catch ex As Exception
                    ' Any exception during encoding or swapping is reported as a range error,
                    ' whatever its actual message.
                    cause = Risorse.OPCError.OPC_E_RANGE
                End Try

            End If


            If cause.IsEmptyOrWhiteSpace Then
                ' Scrivi marks a pending write for whatever polls it. A command tag also starts
                ' its command's timer.
                mScrivi = True
                If Me.IsCommand Then
                    mCommand.StartTimer()
                End If

                Return True
            Else
                mScrivi = False

                Logger.WriteError(Name & " - Write Value(" & value.ToString & "): " & cause, True)
                Return False
            End If
        End Function

        ''' <summary>
        ''' indica se la variabile è stata sottoscritta oppure no
        ''' </summary>
        <XmlIgnore()>
        Public Property Subscribed() As Boolean Implements IVariable.Subscribed
            Get
                Return mSottoscritta
            End Get
            Set(ByVal value As Boolean)
                mSottoscritta = value
            End Set
        End Property

        ''' <summary>
        ''' serve per trattare le variabili importate nelle macro a runtime.
        ''' Le variabili importate non possono mai salvarsi nel progetto ma devono essere sempre dichiarare a codice, quindi quando vengono salvate le aggiorno a dynamic.
        ''' </summary>
        Public Property Dynamic() As Boolean Implements Landador.Driver.IVariable.Dynamic
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)
                mDynamic = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning a type resets the current value to that type's zero, and an unknown id is
        ''' coerced to TYPE_INT. Datatype below does the same through the enum.
        ''' </summary>
        Public Property TipoDati() As Integer
            Get
                Return mTipoDati
            End Get
            Set(ByVal value As Integer)
                mTipoDati = value
                valoreIniziale()
            End Set
        End Property
        Public Property Datatype As ProtocolDataType
            Get
                Return CType(mTipoDati, ProtocolDataType)
            End Get
            Set(value As ProtocolDataType)
                mTipoDati = CInt(value)
                valoreIniziale()
            End Set
        End Property
        Public Property Indirizzo() As Integer
            Get
                Return mIndirizzo
            End Get
            Set(ByVal value As Integer)
                mIndirizzo = value
            End Set
        End Property
        ''' <summary>
        ''' Indirizzo is stored 1-based. Example: Indirizzo 40 reads here as 39, and assigning 0
        ''' here stores 1.
        ''' </summary>
        <XmlIgnore()>
        Public Property IndirizzoBase0() As Integer
            Get
                Return mIndirizzo - 1
            End Get
            Set(ByVal value As Integer)
                mIndirizzo = value + 1
            End Set
        End Property
        Friend ReadOnly Property IndirizzoCompare() As String
            Get
                ' Zero-padded to six digits so that string order matches numeric order. Example:
                ' "000040" sorts before "000100".
                Return mIndirizzo.ToString("000000")
            End Get
        End Property
        Public Property Bit() As Integer
            Get
                Return mBit
            End Get
            Set(ByVal value As Integer)
                ' Clamped to 0..15. Example: 20 is stored as 15 and -3 as 0.
                If value < 0 Then
                    value = 0
                End If
                If value > 15 Then
                    value = 15
                End If
                mBit = value
            End Set
        End Property
        Public ReadOnly Property BitToString() As String
            Get
                ' The bit number is shown only for Boolean tags in input or output register areas.
                ' String tags show their length, and all others show an empty string.
                If (mTipo = ProtocolArea.InputRegister OrElse mTipo = ProtocolArea.OutputRegister) AndAlso mTipoDati = ProtocolDataType.TYPE_BOOLEAN Then
                    Return mBit.ToString
                Else
                    If Datatype = ProtocolDataType.TYPE_STRING Then
                        Return mLength.ToString
                    End If
                    Return ""
                End If
            End Get
        End Property

        Public Property Tipo() As Integer
            Get
                Return mTipo
            End Get
            Set(ByVal value As Integer)
                mTipo = value
            End Set
        End Property
        Public ReadOnly Property TipoToString() As String
            Get
                ' Falls back to "Type Error" when the area id is not found.
                Return strTipo(mTipo)
            End Get
        End Property
        Public Property ByteOffset() As Integer
            Get
                Return mByteOffset
            End Get
            Set(ByVal value As Integer)
                mByteOffset = value
            End Set
        End Property

        Public Property SoloInScrittura() As Boolean
            Get
                Return mSoloInScrittura
            End Get
            Set(ByVal value As Boolean)
                mSoloInScrittura = value
            End Set
        End Property

        Public Property Length As Integer
            Get
                Return mLength
            End Get
            Set(ByVal Value As Integer)
                ' Clamped to 1..LengthMax before the value is reset. Example: 300 becomes 240.
                If Value < 1 Then Value = 1
                If Value > LengthMax Then Value = LengthMax
                mLength = Value
                valoreIniziale()
            End Set
        End Property

        Public ReadOnly Property LengthToString() As String
            Get
                Select Case mTipoDati


                    Case ProtocolDataType.TYPE_STRING 'stringa ascii
                        Return mLength.ToString

                End Select
                Return ""
            End Get
        End Property
        Public ReadOnly Property Dispositivo() As Dispositivo
            Get
                Return mParent
            End Get
        End Property

        <XmlIgnore()>
        Public Property Parent() As Object
            Get
                Return mParent
            End Get
            Set(ByVal value As Object)
                ' Only a Dispositivo or Nothing is accepted, and any other object throws. The
                ' property is XmlIgnore, so a deserialized tag has no parent until this is set.
                If value Is Nothing Then
                    mParent = Nothing
                ElseIf TypeOf value Is Dispositivo Then
                    mParent = CType(value, Dispositivo)
                Else
                    Throw New Exception("Bad parent Object type")
                End If
            End Set
        End Property

        ''' <summary>
        ''' numero di elemnti di cui è composta la variabile Word(2)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NumeroElementi() As Integer
            Get

                'aggiunge un eventuale elemento in caso di byteoffset 
                If mTipoDati = ProtocolDataType.TYPE_STRING Then
                    ' A string uses one element per two characters, rounded up. Example: Length 24
                    ' gives 12 and Length 5 gives 3.
                    Return (mLength + 1) \ 2

                ElseIf mByteOffset = 0 Then
                    Return LandadorApplication.Config.Definition.ElencoTipoDati.FindByID(mTipoDati).NumElem
                Else
                    ' A non-zero byte offset adds one element to the configured count. Example: a
                    ' 2-element type at offset 1 uses 3.
                    Return CShort(LandadorApplication.Config.Definition.ElencoTipoDati.FindByID(mTipoDati).NumElem + 1)
                End If
            End Get
        End Property


        ''' <summary>
        ''' indica se il tag è associato ad un comando
        ''' </summary>
        Public ReadOnly Property IsCommand As Boolean
            Get
                Return mCommand IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property Command() As Command
            Get
                Return mCommand
            End Get
        End Property

        Public ReadOnly Property IsBeginCommand As Boolean
            Get
                Return mIsBeginCommand
            End Get
        End Property

        Public Sub SetCommand(ByVal command As Command, ByVal isBeginCommand As Boolean)
            mCommand = command

            ' A tag without a command can never be flagged as the begin command.
            If command Is Nothing Then
                mIsBeginCommand = False
            Else
                mIsBeginCommand = isBeginCommand
            End If
        End Sub

        ''' <summary>
        ''' Variabile attiva
        ''' </summary>
        Public Property Attivo() As Boolean
            Get
                Return mAttivo
            End Get
            Set(ByVal value As Boolean)
                mAttivo = value
            End Set
        End Property

        ''' <summary>
        ''' indica se la variabile è attiva basandosi sulle varie proprità
        ''' </summary>
        Friend ReadOnly Property IsActive() As Boolean
            Get
                ' A subscribed tag counts as active regardless of its flags. mParent.Attivo is
                ' read only when Attivo is True, so a parent is then required.
                Return (mAttivo AndAlso mParent.Attivo) OrElse mSottoscritta
            End Get
        End Property

        ''' <summary>
        ''' Variable Name
        ''' </summary>
        Public Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal Value As String)
                mName = Value
            End Set
        End Property

        Public Property Description() As String Implements IVariable.Description
            Get
                Return mDescription
            End Get
            Set(ByVal value As String)
                mDescription = value
            End Set
        End Property

        ''' <summary>
        ''' Variable Handle
        ''' </summary>
        Friend Property Handle() As Integer
            Get
                Return mHandle
            End Get
            Set(ByVal Value As Integer)
                mHandle = Value
            End Set
        End Property

        Friend ReadOnly Property Key() As String
            Get
                ' Area id followed by a five-digit address. Example: area 3, address 40 gives
                ' "300040". Addresses above 99999 produce a longer key.
                Return mTipo.ToString & mIndirizzo.ToString("00000")
            End Get
        End Property

        ''' <summary>
        ''' millisecondi trascorsi dall'ultimo aggiornamento
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MsTrascorsi() As Integer
            Get
                Dim ts As TimeSpan = Date.Now.Subtract(mLastReadTime)

                ' If the clock went backwards, the time is reset to MinValue, which pushes the
                ' result to the cap.
                If ts.Ticks < 0 Then
                    mLastReadTime = Nothing
                    ts = Date.Now.Subtract(mLastReadTime)
                End If
                ' 36000000000 ticks are 3600 seconds. Ticks \ 10000 gives milliseconds, so 2.5 s
                ' (25000000 ticks) returns 2500.
                If ts.Ticks > 36000000000 Then     'limita a 3600 secondi
                    Return 3600000
                Else
                    Return CInt(ts.Ticks \ 10000)
                End If
            End Get
        End Property

        Public ReadOnly Property LastReadTime() As Date
            Get
                Return mLastReadTime
            End Get
        End Property
        Public ReadOnly Property LastReadTimeToString As String
            Get
                ' Nothing equals Date.MinValue, so a tag that was never read or has been
                ' disconnected shows this placeholder.
                If mLastReadTime = Nothing Then Return "????????"
                Return mLastReadTime.ToString(LandadorApplication.Progetto.OpzioniProgetto.DateTimeFormat.DateTimeMs)
            End Get
        End Property

        Public ReadOnly Property Index() As Integer
            Get
                If Me.Dispositivo Is Nothing Then
                    Return -1
                Else
                    ' Position in the parent's Variabili list, or -1 when the tag has no device or
                    ' is not in that list.
                    Return Me.Dispositivo.Variabili.IndexOf(Me)
                End If
            End Get
        End Property

        Public ReadOnly Property IsWritable As Boolean Implements IVariable.IsWritable
            Get
                Return mTipo = ProtocolArea.OutputCoil OrElse mTipo = ProtocolArea.OutputRegister
            End Get
        End Property

        Public ReadOnly Property FC_Read As Byte
            Get
                ' FC_Read, FC_Write and IsBit all look up the configuration entry by data type,
                ' area and a third id fixed at 0.
                Return LandadorApplication.Config.Definition.TipoDati.FindByIDTipoDatiIDAreaIDTipoPLC(TipoDati, Tipo, 0).FCRead
            End Get
        End Property

        Public ReadOnly Property FC_Write As Byte
            Get
                Return LandadorApplication.Config.Definition.TipoDati.FindByIDTipoDatiIDAreaIDTipoPLC(TipoDati, Tipo, 0).FCWrite
            End Get
        End Property

        Public ReadOnly Property IsBit As Boolean
            Get
                Return LandadorApplication.Config.Definition.TipoDati.FindByIDTipoDatiIDAreaIDTipoPLC(TipoDati, Tipo, 0).Bit
            End Get
        End Property

        <XmlIgnore()>
        Public Property RegisterValue() As Short
            Get
                Return mRegisterValue
            End Get
            Set(ByVal value As Short)
                mRegisterValue = value
            End Set
        End Property

        ''' <summary>
        ''' indica se la variabile è in read-modify-write
        ''' </summary>
        ''' <remarks></remarks>
        <XmlIgnore()>
        Public Property ReadModifyWrite() As Boolean
            Get
                Return mReadModifyWrite
            End Get
            Set(ByVal value As Boolean)
                mReadModifyWrite = value
            End Set
        End Property

        Protected Function strTipo(tipo As Integer) As String
            ' A failed lookup returns a placeholder string instead of throwing. TipoDatiToString
            ' has no such guard.
            Try
                Return LandadorApplication.Config.Definition.ElencoArea.FindByID(tipo).Nome
            Catch ex As Exception
                Return "Type Error"
            End Try
        End Function

        Public ReadOnly Property TipoDatiToString() As String Implements IVariable.TipoDatiToString
            Get
                Return LandadorApplication.Config.Definition.ElencoTipoDati.FindByID(mTipoDati).Nome
            End Get
        End Property

#End Region

        Private Sub valoreIniziale()
            ' An undefined type id is replaced in the field itself, not just for this computation.
            If Not [Enum].IsDefined(GetType(ProtocolDataType), mTipoDati) Then
                mTipoDati = ProtocolDataType.TYPE_INT
            End If

            Dim valore As Object
            Select Case CType(mTipoDati, ProtocolDataType)

                Case ProtocolDataType.TYPE_BOOLEAN
                    valore = False

                ' BCD is held as a Short zero here, while WriteValue converts BCD input with CInt.
                Case ProtocolDataType.TYPE_INT, ProtocolDataType.TYPE_BCD
                    valore = CShort(0)
                Case ProtocolDataType.TYPE_UINT
                    valore = CUShort(0)

                Case ProtocolDataType.TYPE_LONG
                    valore = CInt(0)
                Case ProtocolDataType.TYPE_ULONG
                    valore = CUInt(0)

                Case ProtocolDataType.TYPE_REAL, ProtocolDataType.TYPE_UMESUREMENT, ProtocolDataType.TYPE_SMESUREMENT
                    valore = CSng(0)

                Case ProtocolDataType.TYPE_DOUBLE
                    valore = CDbl(0)
                Case ProtocolDataType.TYPE_ULONG64
                    valore = CULng(0)
                Case ProtocolDataType.TYPE_LONG64
                    valore = CLng(0)


                Case ProtocolDataType.TYPE_STRING
                    valore = String.Empty

                Case Else
                    valore = String.Empty
            End Select

            ' The initial value passes through scaling like any other read value.
            mValore = mScaling.GetScaledValue(valore)

        End Sub

        ''' <summary>
        ''' Declared Overloads, not Overrides, so it is used only through a Variabile reference.
        ''' Unlike ItemID, it still returns "Device.Name" or just the name when parents are missing.
        ''' </summary>
        Public Overloads Function ToString() As String
            Dim s As String = mName
            If Not Me.Dispositivo Is Nothing Then
                s = Me.Dispositivo.Name & "." & s
                If Not Me.Dispositivo.Connessione Is Nothing Then
                    s = Me.Dispositivo.Connessione.Name & "." & s
                End If

            End If
            Return s
        End Function
    End Class
End Namespace
