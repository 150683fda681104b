Imports System.IO

Namespace McLog

    ''' <summary>
    ''' Log dell'applicazione: ogni messaggio tenuto va, con data e ora, nel file del giorno
    ''' (&lt;nome&gt;_aaaaMMgg.log) e nel controllo <see cref="LogControl"/>. Si può scrivere da
    ''' qualsiasi thread.
    ''' </summary>
    Public Class Log
        Implements IDisposable

        ''' <summary>
        ''' Guards the settings, the writer and the open file name, so lines from several threads
        ''' don't interleave and the file is not reopened twice at once.
        ''' </summary>
        Private ReadOnly mLock As New Object
        Private ReadOnly mNome As String
        Private mImpostazioni As New ImpostazioniLog
        Private mLogAll As Boolean
        ''' <summary>
        ''' Default format until DateTimeFormat is set; used for the file lines and passed on to the
        ''' control.
        ''' </summary>
        Private mDateTimeFormat As String = New Utility.DateTimeFormats().DateTimeMs
        Private mLogControl As ILogControl
        Private mWriter As StreamWriter
        ''' <summary>
        ''' Path the current writer is writing to; compared with File on each write, so a new day or
        ''' a new folder switches files.
        ''' </summary>
        Private mFileAperto As String

        ''' <param name="nome">nome base dei file di log.</param>
        Public Sub New(ByVal nome As String)
            mNome = nome
        End Sub

#Region " Proprietà "
        Public Property Impostazioni As ImpostazioniLog
            Get
                Return mImpostazioni
            End Get
            Set(value As ImpostazioniLog)
                SyncLock mLock
                    ' Nothing resets to the defaults (all types kept, default folder). The file is
                    ' closed so the next write reopens it in the folder the new settings give.
                    mImpostazioni = If(value, New ImpostazioniLog)
                    chiudiFile()
                End SyncLock
            End Set
        End Property

        ''' <summary>
        ''' Tiene i messaggi di tutti gli oggetti, anche di quelli col log disabilitato.
        ''' </summary>
        Public Property LogAll As Boolean
            Get
                Return mLogAll
            End Get
            Set(value As Boolean)
                mLogAll = value
            End Set
        End Property

        Public Property DateTimeFormat As String
            Get
                Return mDateTimeFormat
            End Get
            Set(value As String)
                mDateTimeFormat = value
                ' Only a LoggerControl receives the format; other ILogControl implementations are
                ' left as they are.
                Dim ctl As LoggerControl = TryCast(mLogControl, LoggerControl)
                If ctl IsNot Nothing Then ctl.DateTimeFormat = value
            End Set
        End Property

        Public Property LogControl As ILogControl
            Get
                Return mLogControl
            End Get
            Set(value As ILogControl)
                mLogControl = value
                ' A newly assigned control gets the current format at once.
                Me.DateTimeFormat = mDateTimeFormat
            End Set
        End Property

        ''' <summary>
        ''' File di log di oggi.
        ''' </summary>
        Public ReadOnly Property File As String
            Get
                Dim cartella As String = mImpostazioni.Cartella
                ' Recomputed on each call, so after midnight the next write starts a new file.
                If String.IsNullOrEmpty(cartella) Then cartella = Path.Combine(Configurazione.App.CartellaDati, "Log")
                Return Path.Combine(cartella, mNome & "_" & Date.Today.ToString("yyyyMMdd") & ".log")
            End Get
        End Property
#End Region

#Region " Scrittura "
        Public Sub WriteInfo(ByVal text As String, ByVal enabled As Boolean)
            scrivi(text, TipoLog.Info, enabled)
        End Sub

        Public Sub WriteError(ByVal text As String, ByVal enabled As Boolean)
            scrivi(text, TipoLog.Error, enabled)
        End Sub

        Public Sub WriteException(ByVal text As String, ByVal enabled As Boolean)
            scrivi(text, TipoLog.Exception, enabled)
        End Sub

        Public Sub WriteTrace(ByVal text As String, ByVal enabled As Boolean)
            scrivi(text, TipoLog.Trace, enabled)
        End Sub

        Public Sub WriteDati(ByVal text As String, ByVal enabled As Boolean)
            scrivi(text, TipoLog.Dati, enabled)
        End Sub

        Public Sub Write(ByVal text As String, ByVal tipo As TipoLog)
            scrivi(text, tipo, True)
        End Sub

        Private Sub scrivi(ByVal text As String, ByVal tipo As TipoLog, ByVal enabled As Boolean)
            ' enabled is the caller's per-object flag; LogAll overrides it, but the per-type
            ' filter below still applies.
            If Not (enabled OrElse mLogAll) Then Exit Sub
            ' Taken before waiting for the lock, so file and control show when the message was
            ' produced.
            Dim ora As DateTime = DateTime.Now
            SyncLock mLock
                ' Exiting here also skips the control, so a filtered type appears nowhere.
                If Not mImpostazioni.Abilitato(tipo) Then Exit Sub
                If mImpostazioni.LogSuFile Then
                    Try
                        apriFile()
                        ' Tab-separated: time in mDateTimeFormat, type name, text.
                        mWriter.WriteLine("{0}" & vbTab & "{1}" & vbTab & "{2}", ora.ToString(mDateTimeFormat), tipo, text)
                    Catch ex As IOException
                        ' Un file non scrivibile non ferma il programma: resta la riga a video.
                        chiudiFile()
                    Catch ex As UnauthorizedAccessException
                        ' Dropping the writer makes the next message try to open the file again.
                        chiudiFile()
                    End Try
                End If
            End SyncLock
            ' Outside the lock so a slow control does not hold up other threads; it runs for each
            ' message that passed the filter, even when the file write failed.
            mLogControl?.AddLine(ora, tipo, text)
        End Sub

        Private Sub apriFile()
            Dim file As String = Me.File
            ' Same file as before: the open writer is reused.
            If mWriter IsNot Nothing AndAlso file = mFileAperto Then Exit Sub
            chiudiFile()
            Directory.CreateDirectory(Path.GetDirectoryName(file))
            ' Append keeps the earlier lines of the day, ReadWrite sharing lets the file be opened
            ' elsewhere while logging, and AutoFlush puts each line on disk at once.
            mWriter = New StreamWriter(New FileStream(file, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)) With {.AutoFlush = True}
            mFileAperto = file
        End Sub

        Private Sub chiudiFile()
            If mWriter Is Nothing Then Exit Sub
            mWriter.Dispose()
            mWriter = Nothing
        End Sub

        Public Sub Flush()
            SyncLock mLock
                mWriter?.Flush()
            End SyncLock
        End Sub
#End Region

        ''' <summary>
        ''' Only the writer is released; a later write opens the file again through apriFile.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            SyncLock mLock
                chiudiFile()
            End SyncLock
        End Sub

#Region "LogEventArgs"
        ''' <summary>
        ''' Messaggio di log sollevato da un componente (es. gli slave Modbus) e scritto dal Log.
        ''' </summary>
        Public Class LogEventArgs
            Inherits EventArgs

            Public ReadOnly Property Message As String
            Public ReadOnly Property Type As TipoLog

            Public Sub New(message As String, type As TipoLog)
                Me.Message = message
                Me.Type = type
            End Sub
        End Class
#End Region

    End Class

End Namespace
